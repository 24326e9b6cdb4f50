Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Reports

#Region "Selection shared by the hosted-service reports"

        ''' <summary>
        ''' The conditions every hosted-service report applies to its subscriptions (alias s), their
        ''' customers (cu), the customers' companies (co) and those companies' parents (pc): the services
        ''' of CompanyId (1: every company) and, unless OwnCustomersOnly, of its resellers and their
        ''' resellers; of active subscriptions and customers unless IncludeCancelled; of one customer
        ''' (CustomerId &gt; 0) or of a sub-reseller's customers (SubResellerID &gt; 0); none for a
        ''' StaffRoleId that is not a role of CompanyId; and the parts of the customer's and the company's
        ''' names given.
        ''' </summary>
        Private Shared Function ServiceScope(ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal CustomerName As String, ByVal CompanyName As String,
                                             ByVal SubResellerID As Object, ByVal StaffRoleId As Object, ByVal OwnCustomersOnly As Boolean,
                                             ByVal IncludeCancelled As Boolean, ByVal Parameters As List(Of SqlParameter)) As String
            ' ToInt turns the loosely typed company id into the number used twice: to choose the
            ' scope text and as the @CompanyId value.
            Dim company As Integer = General.ToInt(CompanyId)
            ' Company 1 without OwnCustomersOnly gives "1 = 1", so services of every company
            ' match. OwnCustomersOnly keeps only customers directly under @CompanyId. Any other
            ' company also takes customers of its child companies (co) and of their children (pc),
            ' two levels down. Example for company 7: a customer of company 12 whose parent is 7
            ' matches, and so does a customer of company 20 whose parent 12 has parent 7.
            Dim scope As String = If(OwnCustomersOnly OrElse company <> 1,
                If(OwnCustomersOnly, "cu.CompanyId = @CompanyId", "(cu.CompanyId = @CompanyId OR co.ParentCompanyId = @CompanyId OR pc.ParentCompanyId = @CompanyId)"),
                "1 = 1")
            ' The parameter names are fixed, so a list may pass through ServiceScope only once,
            ' and callers must give their own parameters other names. The name filters are wrapped
            ' in % as Part does, so an empty or Nothing name matches any non-null name.
            Parameters.AddRange({General.Param("@CompanyId", company), General.Param("@IncludeCancelled", IncludeCancelled),
                                 General.Param("@CustomerId", General.ToInt(CustomerId)), General.Param("@SubResellerId", General.ToInt(SubResellerID)),
                                 General.Param("@StaffRoleId", General.ToInt(StaffRoleId)),
                                 General.Param("@CustomerName", "%" & If(CustomerName, String.Empty).Trim() & "%"),
                                 General.Param("@CompanyName", "%" & If(CompanyName, String.Empty).Trim() & "%")})
            ' Each optional filter has the form "(@x <= 0 OR ...)", so a zero or negative id
            ' switches it off inside SQL and the text stays the same. The staff-role test does not
            ' depend on the row. A role that is not one of CompanyId's makes EXISTS false for
            ' every row, and the query returns nothing. SubResellerId matches only customers
            ' directly under that company. The text has no leading WHERE or AND, so callers put it
            ' after WHERE or join it with AND.
            Return scope & " AND (@IncludeCancelled = 1 OR (cu.StillCustomer = 1 AND s.IsCancelled = 0)) " &
                "AND (@CustomerId <= 0 OR cu.CustomerId = @CustomerId) AND (@SubResellerId <= 0 OR cu.CompanyId = @SubResellerId) " &
                "AND (@StaffRoleId <= 0 OR EXISTS (SELECT 1 FROM HB_tblRoles r WHERE r.RoleId = @StaffRoleId AND r.CompanyId = @CompanyId)) " &
                "AND (cu.FirstName + N' ' + cu.LastName) LIKE @CustomerName AND co.CName LIKE @CompanyName"
        End Function

        ''' <summary>
        ''' The joins from a subscription (s) to its customer (cu), the customer's company (co) and that
        ''' company's parent (pc), with the customer's and the company's names (CustomerName, CompanyName).
        ''' </summary>
        Private Const CustomerJoins As String =
            " INNER JOIN HB_tblCustomers cu ON cu.CustomerId = s.CustomerId INNER JOIN HB_tblCompanies co ON co.CompanyId = cu.CompanyId " &
            "LEFT JOIN HB_tblCompanies pc ON pc.CompanyId = co.ParentCompanyId "

        ''' <summary>
        ''' The aliases CustomerName and CompanyName are the source column names that Build reads in
        ''' each Generate method. Both depend on the cu and co aliases that CustomerJoins sets up.
        ''' </summary>
        Private Const CustomerColumns As String = "cu.CustomerId, cu.FirstName + N' ' + cu.LastName AS CustomerName, co.CName AS CompanyName"

        ''' <summary>
        ''' A part of a text to look for with LIKE ("%part%"; empty: anything).
        ''' </summary>
        Private Shared Function Part(ByVal Text As String) As String
            ' Nothing becomes "%%", which matches any non-null value. Surrounding spaces are
            ' trimmed. A % or _ inside Text keeps its LIKE meaning, because nothing is escaped.
            Return "%" & If(Text, String.Empty).Trim() & "%"
        End Function

        ''' <summary>
        ''' One page of a report's rows: PageSize rows from page PageIndex (from 1); every row when
        ''' PageSize is 0. TotalRecords is the number of rows of all pages.
        ''' </summary>
        Friend Shared Function Page(ByVal Rows As DataTable, ByVal PageIndex As Integer, ByVal PageSize As Integer, ByRef TotalRecords As Integer) As DataTable
            ' This is set before the early return, so callers get the full row count whether or
            ' not a page is cut.
            TotalRecords = Rows.Rows.Count
            ' A PageSize of 0 or below returns the same table object, not a copy.
            If PageSize <= 0 Then Return Rows
            ' Clone copies only the columns, so the page starts with the same schema and no rows.
            Dim paged As DataTable = Rows.Clone()
            ' A PageIndex below 1 is treated as 1. Example: PageIndex 3 with PageSize 20 skips 40
            ' rows and takes rows 41 to 60. A page past the end gives an empty table. Rows keep
            ' the order of the query's ORDER BY, so pages only split consistently if that order is
            ' fixed.
            For Each row As DataRow In Rows.Rows.Cast(Of DataRow)().Skip((Math.Max(PageIndex, 1) - 1) * PageSize).Take(PageSize)
                ' ImportRow copies the row's values into the page table, because a DataRow can
                ' belong to only one table.
                paged.ImportRow(row)
            Next
            Return paged
        End Function

        ''' <summary>
        ''' A report table: one column per (header resource key or text, source column, type), filled from
        ''' the rows. Headers are in the report's language; a key without a text stays as it is.
        ''' </summary>
        Private Function Build(ByVal TableName As String, ByVal Rows As DataTable, ByVal ParamArray Columns()() As Object) As DataTable
            ' TableName becomes the name of the resulting DataTable.
            Dim report As New DataTable(TableName)
            ' Each entry is {header key or text, source column, Type}, and the report's columns
            ' follow the order of the entries. The output of Header is used as the column name, so
            ' two entries whose headers come out the same make Columns.Add throw.
            For Each column As Object() In Columns
                report.Columns.Add(Header(CStr(column(0))), CType(column(2), Type))
            Next
            ' This is one pass over the rows it is given. The paged Generate methods pass only the
            ' current page, so only those rows are converted.
            For Each row As DataRow In Rows.Rows
                ' Each output column reads its value by source name, and a name that is not in
                ' Rows throws. The value is converted to the entry's type with Convert.ChangeType,
                ' e.g. a COUNT int to Integer or a bit to Boolean. DBNull is turned into Nothing
                ' first, because ChangeType cannot turn DBNull into a value type.
                report.Rows.Add(Columns.Select(Function(c) If(IsDBNull(row(CStr(c(1)))), Nothing, Convert.ChangeType(row(CStr(c(1))), CType(c(2), Type)))).ToArray())
            Next
            Return report
        End Function

#End Region

#Region "Exchange"

        ''' <summary>
        ''' The Exchange organisations a report selects (see ServiceScope), by name: OrganizationId,
        ''' OrganizationName, CustomerId, CustomerName, CompanyName, Mailboxes and the user, shared and
        ''' resource (room and equipment) mailboxes among them. Disabled mailboxes count only with
        ''' CountDisabledMailboxes.
        ''' </summary>
        Public Shared Function ExchangeOrganizations(ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CompanyName As String,
                                                     ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal SubResellerID As Object,
                                                     ByVal StaffRoleId As Object, ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean,
                                                     ByVal CountDisabledMailboxes As Boolean) As DataTable
            ' These two parameters are added before ServiceScope, so its parameters follow them in
            ' the list. @CountDisabled is the bit that every count subquery tests.
            Dim parameters As New List(Of SqlParameter) From {General.Param("@OrganizationName", Part(OrganizationName)),
                                                              General.Param("@CountDisabled", CountDisabledMailboxes)}
            ' ServiceScope appends its parameters to this same list, which goes with the query as
            ' one array.
            Dim scope As String = ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, parameters)
            ' Builds one correlated COUNT subquery per report column. The condition must be empty
            ' or start with " AND ". Example: count("") counts all mailboxes of the organisation,
            ' or only those with Disabled = 0 when @CountDisabled is 0. The typed counts add a
            ' MailboxType test to that same base.
            Dim count = Function(condition As String) As String
                            Return "(SELECT COUNT(*) FROM HB_tblExchangeMailboxes m WHERE m.OrganizationId = o.OrganizationId " &
                                   "AND (@CountDisabled = 1 OR m.Disabled = 0)" & condition & ")"
                        End Function
            ' Organisations are reached through their hosting subscription (s.Id =
            ' o.ExchHostingId), so the s, cu, co and pc aliases of the scope apply. Sorting by
            ' OrganizationId after the name keeps equal names in a fixed order, which Page needs
            ' to split pages consistently.
            Return General.FillTable(Nothing, "ExchangeOrganizations",
                "SELECT o.OrganizationId, o.OrganizationName, " & CustomerColumns & ", " & count("") & " AS Mailboxes, " &
                count(" AND m.MailboxType = N'User Mailbox'") & " AS UserMailboxes, " & count(" AND m.MailboxType = N'Shared Mailbox'") & " AS SharedMailboxes, " &
                count(" AND m.MailboxType IN (N'Room Mailbox', N'Equipment Mailbox')") & " AS ResourceMailboxes " &
                "FROM HB_tblExchangeOrganizations o INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId" & CustomerJoins &
                "WHERE " & scope & " AND o.OrganizationName LIKE @OrganizationName ORDER BY o.OrganizationName, o.OrganizationId",
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The Exchange organisation usage report (Organization, Client Name, Reseller Name, Mailboxes,
        ''' user, shared and resource mailboxes) of the organisations selected (see ExchangeOrganizations);
        ''' CompanyId and CustomerId 0 take the report's own. One page of PageSize rows (0: all).
        ''' </summary>
        Public Function GenerateExchangeOrganizationUsageReport(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String,
                                                                ByVal CompanyName As String, ByVal CustomerId As Object, ByVal LanguageCode As Object,
                                                                ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal SubResellerID As Object,
                                                                ByVal CountDisabledMailboxes As Boolean, ByVal PageIndex As Integer, ByVal PageSize As Integer,
                                                                ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            ' OwnCompany and OwnCustomer replace a 0 with the report's own company or customer
            ' before selecting. When the caller passes 0 and the report's own customer is nonzero,
            ' the selection narrows to that customer.
            Dim rows As DataTable = ExchangeOrganizations(OrganizationName, CustomerName, CompanyName, OwnCompany(CompanyId), OwnCustomer(CustomerId),
                                                          SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, CountDisabledMailboxes)
            ' Rows are paged first and built second. TotalRecords therefore counts every selected
            ' organisation, while the table holds only one page. Each triple is a header key or
            ' text, a column of ExchangeOrganizations and an output type; the source names must
            ' match the query's aliases.
            Return Build("ExchangeOrganizationUsage", Page(rows, PageIndex, PageSize, TotalRecords),
                         {"DGN1110357", "OrganizationName", GetType(String)}, {"GN000170", "CustomerName", GetType(String)},
                         {"SPT002811", "CompanyName", GetType(String)}, {"DGN1110429", "Mailboxes", GetType(Integer)},
                         {"UserMailboxes", "UserMailboxes", GetType(Integer)}, {"SharedMailboxes", "SharedMailboxes", GetType(Integer)},
                         {"ResourceMailboxes", "ResourceMailboxes", GetType(Integer)})
        End Function

        ''' <summary>
        ''' The mailboxes a report selects (see ServiceScope), by organisation and display name:
        ''' OrganizationName, CustomerId, CustomerName, CompanyName, MailboxDisplayName, EmailAddress, UPN,
        ''' Alias, MailboxType, DatabaseName, Disabled, ForwardingEnabled, ForwardTo, CreatedDate. Each text
        ''' filter matches a part of its column; "-1" (or -1) and empty filters match anything.
        ''' </summary>
        Public Shared Function ExchangeMailboxes(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CustomerId As Object,
                                                 ByVal CompanyName As String, ByVal MailboxType As String, ByVal OwnCustomersOnly As Boolean,
                                                 ByVal IncludeCancelled As Boolean, ByVal DisplayName As String, ByVal EmailAddress As String, ByVal UPN As String,
                                                 ByVal MailboxAlias As String, ByVal DatabaseName As String, ByVal OrganizationId As String, ByVal ForwardTo As String,
                                                 ByVal CreatedFrom As String, ByVal CreatedTo As String, ByVal UpdatedFrom As String, ByVal UpdatedTo As String,
                                                 ByVal SearchText As String, ByVal DisabledState As Integer, ByVal ForwardingState As String,
                                                 ByVal DeliverAndForwardOnly As Boolean, ByVal SubResellerID As Object, ByVal SortColumn As String,
                                                 ByVal SortDirection As String, ByVal EmailDomain As String, ByVal CustomerEmail As String,
                                                 ByVal PackageId As String, ByVal ServerGroupId As String, ByVal SGMemberId As String,
                                                 ByVal SubscriptionId As String, ByVal StaffRoleId As Object) As DataTable
            ' ServiceScope and the three filter helpers below share this one list. Its Count at
            ' the moment of each addition is what keeps the helpers' parameter names unique.
            Dim parameters As New List(Of SqlParameter)
            ' The scope is the first condition. Every filter below adds another entry, and all
            ' entries are joined with AND into the WHERE clause.
            Dim where As New List(Of String) From {ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId,
                                                                OwnCustomersOnly, IncludeCancelled, parameters)}
            ' Adds "column LIKE %value%" only for a non-blank value. A blank filter adds neither a
            ' condition nor a parameter.
            Dim matchPart = Sub(column As String, value As String)
                           If String.IsNullOrWhiteSpace(value) Then Return
                           ' The name comes from the list size at this moment, so it never
                           ' repeats. With ServiceScope's seven parameters already present, the
                           ' first filter added is @Like7, and the next addition by any helper
                           ' uses 8.
                           Dim name As String = "@Like" & parameters.Count
                           where.Add(column & " LIKE " & name)
                           parameters.Add(General.Param(name, Part(value)))
                       End Sub
            Dim equal = Sub(column As String, value As String)
                            ' Blank and "-1" mean any value. "0" also means any value, but only
                            ' for columns whose name ends in Id. Example: o.OrganizationId with
                            ' "0" adds nothing, while m.MailboxType with "0" looks for the type
                            ' "0".
                            If String.IsNullOrWhiteSpace(value) OrElse value.Trim() = "-1" OrElse (column.EndsWith("Id") AndAlso value.Trim() = "0") Then Return
                            Dim name As String = "@Equal" & parameters.Count
                            where.Add(column & " = " & name)
                            ' The value is passed as trimmed text; SQL Server converts it when it
                            ' is compared with a numeric column.
                            parameters.Add(General.Param(name, value.Trim()))
                        End Sub
            Dim dates = Sub(column As String, value As String, after As Boolean)
                            ' Text that General.ToDate cannot read comes back as Nothing, and the
                            ' bound is then left out.
                            Dim day As Object = General.ToDate(value)
                            If day Is Nothing Then Return
                            Dim name As String = "@Date" & parameters.Count
                            ' A From bound (after True) keeps rows from the start of its day. A To
                            ' bound compares with the start of the next day, so every time on that
                            ' day is kept. Example: a To day D gives "column < D+1 at midnight".
                            where.Add(column & If(after, " >= ", " < ") & name)
                            parameters.Add(General.Param(name, If(after, CDate(day).Date, CDate(day).Date.AddDays(1))))
                        End Sub
            ' The order of these calls only decides the parameter numbers. Each filter stands on
            ' its own and is ANDed with the rest.
            matchPart("o.OrganizationName", OrganizationName) : matchPart("m.MailboxDisplayName", DisplayName) : matchPart("m.EmailAddress", EmailAddress)
            matchPart("m.UPN", UPN) : matchPart("m.Alias", MailboxAlias) : matchPart("m.DatabaseName", DatabaseName) : matchPart("m.ForwardTo", ForwardTo)
            matchPart("cu.PrimaryEmail", CustomerEmail)
            ' A domain given with or without its leading @ becomes "%@domain%". This is a second
            ' LIKE on m.EmailAddress, so it applies together with the EmailAddress filter.
            If Not String.IsNullOrWhiteSpace(EmailDomain) Then matchPart("m.EmailAddress", "@" & EmailDomain.Trim().TrimStart("@"c))
            If Not String.IsNullOrWhiteSpace(SearchText) Then
                ' @Search has a fixed name and is added at most once per call. A row matches when
                ' the text appears in any of the four columns.
                where.Add("(m.MailboxDisplayName LIKE @Search OR m.EmailAddress LIKE @Search OR m.UPN LIKE @Search OR o.OrganizationName LIKE @Search)")
                parameters.Add(General.Param("@Search", Part(SearchText)))
            End If
            ' sp.PackageId comes from a LEFT JOIN on sold packages, so a package filter also drops
            ' subscriptions that have no sold package.
            equal("m.MailboxType", MailboxType) : equal("o.OrganizationId", OrganizationId) : equal("sp.PackageId", PackageId)
            equal("o.ServerGroupId", ServerGroupId) : equal("o.SGMemberId", SGMemberId) : equal("s.Id", SubscriptionId)
            ' Nothing or "-1" passes through unchanged, so equal skips it. Any other value becomes
            ' "1" when ToInt reads it as nonzero, and "0" otherwise; for example "2" filters on
            ' ForwardingEnabled = 1. Because m.ForwardingEnabled does not end in Id, a "0" does
            ' filter.
            equal("m.ForwardingEnabled", If(ForwardingState Is Nothing OrElse ForwardingState.Trim() = "-1", ForwardingState, If(General.ToInt(ForwardingState) <> 0, "1", "0")))
            ' A negative DisabledState means any state. 0 keeps enabled mailboxes and any other
            ' value keeps disabled ones. The literal 0 or 1 goes straight into the text, without a
            ' parameter.
            If DisabledState >= 0 Then where.Add("m.Disabled = " & If(DisabledState <> 0, "1", "0"))
            ' When DeliverAndForwardOnly is False, no condition is added and both kinds of
            ' forwarding pass.
            If DeliverAndForwardOnly Then where.Add("m.DeliverAndForward = 1")
            dates("m.CreatedDate", CreatedFrom, True) : dates("m.CreatedDate", CreatedTo, False)
            dates("m.UpdatedDate", UpdatedFrom, True) : dates("m.UpdatedDate", UpdatedTo, False)

            ' Maps the accepted sort names, matched without regard to case, to SQL columns. Only
            ' these mapped column texts reach ORDER BY, never the caller's SortColumn.
            ' CustomerName sorts by the first name only.
            Dim sortColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
                {"OrganizationName", "o.OrganizationName"}, {"MailboxDisplayName", "m.MailboxDisplayName"}, {"EmailAddress", "m.EmailAddress"},
                {"MailboxType", "m.MailboxType"}, {"CreatedDate", "m.CreatedDate"}, {"CustomerName", "cu.FirstName"}}
            ' An unknown or blank SortColumn falls back to the organisation name. The direction is
            ' DESC only for "desc" in any case, and ASC otherwise. Display name and MailboxId
            ' follow as tie-breakers, so the order stays fixed from page to page.
            Dim order As String = If(sortColumns.ContainsKey(If(SortColumn, String.Empty).Trim()), sortColumns(SortColumn.Trim()), "o.OrganizationName") &
                If(String.Equals(If(SortDirection, String.Empty).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), " DESC", " ASC") & ", m.MailboxDisplayName, m.MailboxId"
            ' CustomerJoins starts and ends with a space, and the strings around it rely on that
            ' to keep words apart.
            Return General.FillTable(Nothing, "ExchangeMailboxes",
                "SELECT o.OrganizationName, " & CustomerColumns & ", m.MailboxDisplayName, m.EmailAddress, m.UPN, m.Alias, m.MailboxType, m.DatabaseName, " &
                "m.Disabled, m.ForwardingEnabled, m.ForwardTo, m.CreatedDate FROM HB_tblExchangeMailboxes m " &
                "INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId" & CustomerJoins &
                "WHERE " & String.Join(" AND ", where) & " ORDER BY " & order,
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The Exchange mailbox usage report (Organization, Client Name, Reseller Name, Mailbox, e-mail
        ''' address, mailbox type, database, disabled, created) of the mailboxes selected (see
        ''' ExchangeMailboxes); CompanyId and CustomerId 0 take the report's own. One page of PageSize rows
        ''' (0: all).
        ''' </summary>
        Public Function GenerateExchangeMailBoxUsageReport(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String,
                                                           ByVal CustomerId As Object, ByVal CompanyName As String, ByVal MailboxType As String,
                                                           ByVal LanguageCode As Object, ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean,
                                                           ByVal DisplayName As String, ByVal EmailAddress As String, ByVal UPN As String, ByVal MailboxAlias As String,
                                                           ByVal DatabaseName As String, ByVal OrganizationId As String, ByVal ForwardTo As String,
                                                           ByVal CreatedFrom As String, ByVal CreatedTo As String, ByVal UpdatedFrom As String, ByVal UpdatedTo As String,
                                                           ByVal SearchText As String, ByVal DisabledState As Integer, ByVal ForwardingState As String,
                                                           ByVal DeliverAndForwardOnly As Boolean, ByVal SubResellerID As Object, ByVal SortColumn As String,
                                                           ByVal SortDirection As String, ByVal EmailDomain As String, ByVal CustomerEmail As String,
                                                           ByVal PackageId As String, ByVal ServerGroupId As String, ByVal SGMemberId As String,
                                                           ByVal SubscriptionId As String, ByVal PageIndex As Integer, ByVal PageSize As Integer,
                                                           ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            ' Passes on the same arguments as ExchangeMailboxes, with a 0 company or customer
            ' replaced by the report's own.
            Dim rows As DataTable = ExchangeMailboxes(OwnCompany(CompanyId), OrganizationName, CustomerName, OwnCustomer(CustomerId), CompanyName, MailboxType,
                                                      OwnCustomersOnly, IncludeCancelled, DisplayName, EmailAddress, UPN, MailboxAlias, DatabaseName,
                                                      OrganizationId, ForwardTo, CreatedFrom, CreatedTo, UpdatedFrom, UpdatedTo, SearchText, DisabledState,
                                                      ForwardingState, DeliverAndForwardOnly, SubResellerID, SortColumn, SortDirection, EmailDomain,
                                                      CustomerEmail, PackageId, ServerGroupId, SGMemberId, SubscriptionId, StaffRoleId)
            ' Disabled stays Boolean and CreatedDate a Date in the built table. Fields the query
            ' returns but no triple names, such as UPN or ForwardTo, are left out of the report.
            Return Build("ExchangeMailboxUsage", Page(rows, PageIndex, PageSize, TotalRecords),
                         {"DGN1110357", "OrganizationName", GetType(String)}, {"GN000170", "CustomerName", GetType(String)},
                         {"SPT002811", "CompanyName", GetType(String)}, {"Mailbox", "MailboxDisplayName", GetType(String)},
                         {"EmailAddress", "EmailAddress", GetType(String)}, {"DGN1110617", "MailboxType", GetType(String)},
                         {"DatabaseName", "DatabaseName", GetType(String)}, {"Disabled", "Disabled", GetType(Boolean)},
                         {"CreatedDate", "CreatedDate", GetType(Date)})
        End Function

#End Region

#Region "Skype for Business"

        ''' <summary>
        ''' The Skype for Business organisations a report selects (see ServiceScope), by name:
        ''' LyncHostingId, OrganizationName, CustomerId, CustomerName, CompanyName, Users, EnterpriseVoiceUsers
        ''' and SIPDomains. Disabled users count only with CountDisabledUsers.
        ''' </summary>
        Public Shared Function LyncOrganizations(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CustomerId As Object,
                                                 ByVal CountDisabledUsers As Boolean, ByVal CompanyName As String, ByVal OwnCustomersOnly As Boolean,
                                                 ByVal IncludeCancelled As Boolean, ByVal SubResellerID As Object, ByVal StaffRoleId As Object) As DataTable
            ' @CountDisabled controls whether disabled users count in both user subqueries. The
            ' organisation name filter is added before the scope's parameters.
            Dim parameters As New List(Of SqlParameter) From {General.Param("@OrganizationName", Part(OrganizationName)),
                                                              General.Param("@CountDisabled", CountDisabledUsers)}
            ' ServiceScope adds its fixed-name parameters after these two, and no names clash.
            Dim scope As String = ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, parameters)
            ' Text shared by the two user counts. The Enterprise Voice count appends its condition
            ' after it, which works because the text ends inside the WHERE clause. Users are tied
            ' to the organisation by subscription id.
            Const users As String = "FROM HB_tblLyncUsers u WHERE u.SubscriptionId = h.SubscriptionId AND (@CountDisabled = 1 OR u.IsEnabled = 1)"
            ' SIPDomains counts every domain of the subscription, with no enabled test.
            ' LyncHostingId after the name keeps equal names in a fixed order for paging.
            Return General.FillTable(Nothing, "LyncOrganizations",
                "SELECT h.LyncHostingId, h.OrgName AS OrganizationName, " & CustomerColumns & ", (SELECT COUNT(*) " & users & ") AS Users, " &
                "(SELECT COUNT(*) " & users & " AND u.EnterpriseVoiceEnabled = 1) AS EnterpriseVoiceUsers, " &
                "(SELECT COUNT(*) FROM HB_tblLyncSIPDomains d WHERE d.SubscriptionId = h.SubscriptionId) AS SIPDomains " &
                "FROM HB_tblLyncHosting h INNER JOIN HB_tblSubscriptions s ON s.Id = h.SubscriptionId" & CustomerJoins &
                "WHERE " & scope & " AND h.OrgName LIKE @OrganizationName ORDER BY h.OrgName, h.LyncHostingId",
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The Skype for Business organisation usage report (Organization, Client Name, Reseller Name,
        ''' Users, Enterprise Voice users, SIP domains) of the organisations selected (see
        ''' LyncOrganizations); CompanyId and CustomerId 0 take the report's own. One page of PageSize rows
        ''' (0: all).
        ''' </summary>
        Public Function GenerateLyncOrganizationReport(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String,
                                                       ByVal CustomerId As Object, ByVal CountDisabledUsers As Boolean, ByVal CompanyName As String,
                                                       ByVal LanguageCode As Object, ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean,
                                                       ByVal SubResellerID As Object, ByVal PageIndex As Integer, ByVal PageSize As Integer,
                                                       ByRef TotalRecords As Integer, ByVal StaffRoleId As Object) As DataTable
            ' A 0 company or customer becomes the report's own before the selection.
            Dim rows As DataTable = LyncOrganizations(OwnCompany(CompanyId), OrganizationName, CustomerName, OwnCustomer(CustomerId), CountDisabledUsers,
                                                      CompanyName, OwnCustomersOnly, IncludeCancelled, SubResellerID, StaffRoleId)
            ' Users and EnterpriseVoiceUsers come from COUNT and are built as Integer.
            ' TotalRecords counts all selected organisations.
            Return Build("LyncOrganizationUsage", Page(rows, PageIndex, PageSize, TotalRecords),
                         {"DGN1110357", "OrganizationName", GetType(String)}, {"GN000170", "CustomerName", GetType(String)},
                         {"SPT002811", "CompanyName", GetType(String)}, {"USM0025", "Users", GetType(Integer)},
                         {"EnterpriseVoiceUsers", "EnterpriseVoiceUsers", GetType(Integer)}, {"SIPDomains", "SIPDomains", GetType(Integer)})
        End Function

        ''' <summary>
        ''' The Skype for Business users a report selects (see ServiceScope), by organisation and SIP
        ''' address: OrganizationName, CustomerId, CustomerName, CompanyName, SIPAddress, DisplayName,
        ''' EnterpriseVoiceEnabled, IsEnabled, CreatedDate. Disabled users only with IncludeDisabledUsers;
        ''' EnterpriseVoice 1 keeps the users who may call phones, 2 the others, 0 both; each text filter
        ''' matches a part of its column.
        ''' </summary>
        Public Shared Function LyncUsers(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CustomerId As Object,
                                         ByVal IncludeDisabledUsers As Boolean, ByVal CompanyName As String, ByVal OwnCustomersOnly As Boolean,
                                         ByVal IncludeCancelled As Boolean, ByVal SIPAddress As String, ByVal FirstName As String, ByVal LastName As String,
                                         ByVal DisplayName As String, ByVal SIPDomain As String, ByVal EnterpriseVoice As Integer, ByVal CreatedFrom As String,
                                         ByVal CreatedTo As String, ByVal SortColumn As String, ByVal SortDirection As String, ByVal SubResellerID As Object,
                                         ByVal StaffRoleId As Object) As DataTable
            ' Every filter here is a fixed-name parameter inside the query text rather than an
            ' optional condition, so a blank text filter becomes "%%" and matches any non-null
            ' value. A blank SIPDomain gives "%". Otherwise it gives "%@domain" with no trailing
            ' %, so only addresses ending in that domain match. A readable CreatedFrom is used as
            ' parsed, and otherwise an early fixed bound applies. A readable CreatedTo moves to
            ' the start of the next day so the whole day is kept, and otherwise a far-future bound
            ' applies.
            Dim parameters As New List(Of SqlParameter) From {
                General.Param("@OrganizationName", Part(OrganizationName)), General.Param("@SIPAddress", Part(SIPAddress)),
                General.Param("@FirstName", Part(FirstName)), General.Param("@LastName", Part(LastName)), General.Param("@DisplayName", Part(DisplayName)),
                General.Param("@SIPDomain", If(String.IsNullOrWhiteSpace(SIPDomain), "%", "%@" & SIPDomain.Trim().TrimStart("@"c))),
                General.Param("@IncludeDisabled", IncludeDisabledUsers), General.Param("@EnterpriseVoice", EnterpriseVoice),
                General.Param("@CreatedFrom", If(General.ToDate(CreatedFrom), CType(New Date(1900, 1, 1), Object))),
                General.Param("@CreatedTo", If(General.ToDate(CreatedTo) Is Nothing, New Date(9999, 12, 31), CDate(General.ToDate(CreatedTo)).Date.AddDays(1)))}
            ' The scope's parameters are appended after this method's own, under different names.
            Dim scope As String = ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, parameters)
            ' Accepted sort names, matched without regard to case, mapped to SQL columns; only
            ' these mapped texts reach ORDER BY.
            Dim sortColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
                {"OrganizationName", "h.OrgName"}, {"SIPAddress", "u.SIPAddress"}, {"DisplayName", "u.DisplayName"}, {"CreatedDate", "u.CreatedDate"}}
            ' Unknown sort names fall back to the organisation name, and any direction other than
            ' "desc" is ASC. SIPAddress follows as the tie-breaker.
            Dim order As String = If(sortColumns.ContainsKey(If(SortColumn, String.Empty).Trim()), sortColumns(SortColumn.Trim()), "h.OrgName") &
                If(String.Equals(If(SortDirection, String.Empty).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), " DESC", " ASC") & ", u.SIPAddress"
            ' The LEFT JOIN to hosting keeps users that have no hosting row. ISNULL gives them an
            ' empty organisation name, so they pass a blank name filter but not a non-blank one.
            ' EnterpriseVoice 0 means any user, 1 only users with Enterprise Voice, and any other
            ' value only users without it. The created range includes From and excludes To.
            Return General.FillTable(Nothing, "LyncUsers",
                "SELECT h.OrgName AS OrganizationName, " & CustomerColumns & ", u.SIPAddress, u.DisplayName, u.EnterpriseVoiceEnabled, u.IsEnabled, u.CreatedDate " &
                "FROM HB_tblLyncUsers u INNER JOIN HB_tblSubscriptions s ON s.Id = u.SubscriptionId " &
                "LEFT JOIN HB_tblLyncHosting h ON h.SubscriptionId = u.SubscriptionId" & CustomerJoins &
                "WHERE " & scope & " AND ISNULL(h.OrgName, N'') LIKE @OrganizationName AND u.SIPAddress LIKE @SIPAddress AND u.SIPAddress LIKE @SIPDomain " &
                "AND u.FirstName LIKE @FirstName AND u.LastName LIKE @LastName AND u.DisplayName LIKE @DisplayName " &
                "AND (@IncludeDisabled = 1 OR u.IsEnabled = 1) AND (@EnterpriseVoice = 0 OR u.EnterpriseVoiceEnabled = CASE WHEN @EnterpriseVoice = 1 THEN 1 ELSE 0 END) " &
                "AND u.CreatedDate >= @CreatedFrom AND u.CreatedDate < @CreatedTo ORDER BY " & order,
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The Skype for Business user usage report (Organization, Client Name, Reseller Name, SIP
        ''' address, display name, Enterprise Voice, enabled) of the users selected (see LyncUsers);
        ''' CompanyId and CustomerId 0 take the report's own. One page of PageSize rows (0: all).
        ''' </summary>
        Public Function GenerateLyncUserReport(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String, ByVal CustomerId As Object,
                                               ByVal IncludeDisabledUsers As Boolean, ByVal CompanyName As String, ByVal LanguageCode As Object,
                                               ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal SIPAddress As String,
                                               ByVal FirstName As String, ByVal LastName As String, ByVal DisplayName As String, ByVal SIPDomain As String,
                                               ByVal EnterpriseVoice As Integer, ByVal CreatedFrom As String, ByVal CreatedTo As String,
                                               ByVal SortColumn As String, ByVal SortDirection As String, ByVal SubResellerID As Object,
                                               ByVal PageIndex As Integer, ByVal PageSize As Integer, ByRef TotalRecords As Integer,
                                               ByVal StaffRoleId As Object) As DataTable
            ' Passes on the arguments in LyncUsers' order, with a 0 company or customer replaced
            ' by the report's own.
            Dim rows As DataTable = LyncUsers(OwnCompany(CompanyId), OrganizationName, CustomerName, OwnCustomer(CustomerId), IncludeDisabledUsers, CompanyName,
                                              OwnCustomersOnly, IncludeCancelled, SIPAddress, FirstName, LastName, DisplayName, SIPDomain, EnterpriseVoice,
                                              CreatedFrom, CreatedTo, SortColumn, SortDirection, SubResellerID, StaffRoleId)
            ' CreatedDate is selected and used for sorting but is not a report column.
            Return Build("LyncUserUsage", Page(rows, PageIndex, PageSize, TotalRecords),
                         {"DGN1110357", "OrganizationName", GetType(String)}, {"GN000170", "CustomerName", GetType(String)},
                         {"SPT002811", "CompanyName", GetType(String)}, {"SIPAddress", "SIPAddress", GetType(String)},
                         {"DisplayName", "DisplayName", GetType(String)}, {"EnterpriseVoice", "EnterpriseVoiceEnabled", GetType(Boolean)},
                         {"Enabled", "IsEnabled", GetType(Boolean)})
        End Function

#End Region

#Region "SharePoint and CRM"

        ''' <summary>
        ''' The SharePoint organisations (subscriptions) a report selects (see ServiceScope), by name:
        ''' SubscriptionId, OrganizationName (the subscription's name), SiteUrl (its site collection, empty
        ''' before one is made), CustomerId, CustomerName, CompanyName and Users (as its server last counted
        ''' them). PackageId narrows to one plan ("0": any); pending subscriptions only with IncludePending.
        ''' </summary>
        Public Shared Function SharePointOrganizations(ByVal OrganizationName As String, ByVal SiteUrl As String, ByVal CustomerName As String,
                                                       ByVal CompanyId As Object, ByVal PackageId As String, ByVal CustomerId As Object,
                                                       ByVal CompanyName As String, ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean,
                                                       ByVal SubResellerID As Object, ByVal IncludePending As Boolean, ByVal StaffRoleId As Object) As DataTable
            ' ToInt turns PackageId into a number, and 0 or below switches the package filter off.
            ' @PackageTypeId keeps only subscriptions of the SharePoint package type.
            Dim parameters As New List(Of SqlParameter) From {
                General.Param("@OrganizationName", Part(OrganizationName)), General.Param("@SiteUrl", Part(SiteUrl)),
                General.Param("@PackageId", General.ToInt(PackageId)), General.Param("@IncludePending", IncludePending),
                General.Param("@PackageTypeId", CInt(Utility.Constants.PackageTypes.SharePoint))}
            ' The scope's parameters follow these in the list.
            Dim scope As String = ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, parameters)
            ' Subscriptions are the rows here. The LEFT JOIN to sites gives one row per matching
            ' site row. A subscription without a site gives one row with an empty SiteUrl, which
            ' still passes a blank SiteUrl filter. Users sums r.Used over the 'SharePointUser'
            ' rows and is 0 when there are none.
            Return General.FillTable(Nothing, "SharePointOrganizations",
                "SELECT s.Id AS SubscriptionId, s.SubscriptionName AS OrganizationName, ISNULL(site.SiteUrl, N'') AS SiteUrl, " & CustomerColumns & ", " &
                "(SELECT ISNULL(SUM(r.Used), 0) FROM HB_tblSubscriptionResourceUsage r WHERE r.SubscriptionId = s.Id AND r.ResourceKind = N'SharePointUser') AS Users " &
                "FROM HB_tblSubscriptions s LEFT JOIN HB_tblSharePointSites site ON site.SubscriptionId = s.Id " &
                "LEFT JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId" & CustomerJoins &
                "WHERE s.PackageTypeId = @PackageTypeId AND " & scope & " AND s.SubscriptionName LIKE @OrganizationName " &
                "AND ISNULL(site.SiteUrl, N'') LIKE @SiteUrl AND (@PackageId <= 0 OR sp.PackageId = @PackageId) " &
                "AND (@IncludePending = 1 OR s.IsPending = 0) ORDER BY s.SubscriptionName, s.Id",
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The SharePoint organisation usage report (Organization, site, Client Name, Reseller Name, Users)
        ''' of the organisations selected (see SharePointOrganizations); CompanyId and CustomerId 0 take the
        ''' report's own. One page of PageSize rows (0: all).
        ''' </summary>
        Public Function GenerateSharePointOrganizationReport(ByVal OrganizationName As String, ByVal SiteUrl As String, ByVal CustomerName As String,
                                                             ByVal CompanyId As Object, ByVal PackageId As String, ByVal CustomerId As Object,
                                                             ByVal CompanyName As String, ByVal LanguageCode As Object, ByVal OwnCustomersOnly As Boolean,
                                                             ByVal IncludeCancelled As Boolean, ByVal SubResellerID As Object, ByVal IncludePending As Boolean,
                                                             ByVal PageIndex As Integer, ByVal PageSize As Integer, ByRef TotalRecords As Integer,
                                                             ByVal StaffRoleId As Object) As DataTable
            ' A 0 company or customer becomes the report's own; PackageId and IncludePending pass
            ' through unchanged.
            Dim rows As DataTable = SharePointOrganizations(OrganizationName, SiteUrl, CustomerName, OwnCompany(CompanyId), PackageId, OwnCustomer(CustomerId),
                                                            CompanyName, OwnCustomersOnly, IncludeCancelled, SubResellerID, IncludePending, StaffRoleId)
            ' Only one page is built, and TotalRecords counts every selected subscription.
            Return Build("SharePointOrganizationUsage", Page(rows, PageIndex, PageSize, TotalRecords),
                         {"DGN1110357", "OrganizationName", GetType(String)}, {"FAM00140", "SiteUrl", GetType(String)},
                         {"GN000170", "CustomerName", GetType(String)}, {"SPT002811", "CompanyName", GetType(String)},
                         {"USM0025", "Users", GetType(Integer)})
        End Function

        ''' <summary>
        ''' The CRM organisations a report selects (see ServiceScope), by name: CRMOrgId, OrganizationName,
        ''' DisplayName, CustomerId, CustomerName, CompanyName and Users (as the CRM server last counted
        ''' them for the subscription). Pending subscriptions only with IncludePending.
        ''' </summary>
        Public Shared Function CRMOrganizations(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String,
                                                ByVal DisplayName As String, ByVal CustomerId As Object, ByVal CompanyName As String,
                                                ByVal OwnCustomersOnly As Boolean, ByVal IncludeCancelled As Boolean, ByVal SubResellerID As Object,
                                                ByVal IncludePending As Boolean, ByVal StaffRoleId As Object) As DataTable
            ' @IncludePending 0 drops subscriptions still marked pending.
            Dim parameters As New List(Of SqlParameter) From {
                General.Param("@OrganizationName", Part(OrganizationName)), General.Param("@DisplayName", Part(DisplayName)),
                General.Param("@IncludePending", IncludePending)}
            Dim scope As String = ServiceScope(CompanyId, CustomerId, CustomerName, CompanyName, SubResellerID, StaffRoleId, OwnCustomersOnly, IncludeCancelled, parameters)
            ' Organisations are joined by subscription. Users is that subscription's total of
            ' 'CRMUser' usage, or 0 when there is none, so several organisations of one
            ' subscription each show the same total.
            Return General.FillTable(Nothing, "CRMOrganizations",
                "SELECT o.CRMOrgId, o.OrganizationName, o.DisplayName, " & CustomerColumns & ", " &
                "(SELECT ISNULL(SUM(r.Used), 0) FROM HB_tblSubscriptionResourceUsage r WHERE r.SubscriptionId = s.Id AND r.ResourceKind = N'CRMUser') AS Users " &
                "FROM HB_tblCRMOrganizations o INNER JOIN HB_tblSubscriptions s ON s.Id = o.SubscriptionId" & CustomerJoins &
                "WHERE " & scope & " AND o.OrganizationName LIKE @OrganizationName AND o.DisplayName LIKE @DisplayName " &
                "AND (@IncludePending = 1 OR s.IsPending = 0) ORDER BY o.OrganizationName, o.CRMOrgId",
                parameters.ToArray())
        End Function

        ''' <summary>
        ''' The CRM organisation usage report (Organization, display name, Client Name, Reseller Name,
        ''' Users) of the organisations selected (see CRMOrganizations); CompanyId 0 takes DefaultCompanyId,
        ''' or the report's own, CustomerId 0 the report's own.
        ''' </summary>
        Public Function GenerateCRMOrganizationReport(ByVal CompanyId As Object, ByVal OrganizationName As String, ByVal CustomerName As String,
                                                      ByVal DisplayName As String, ByVal DefaultCompanyId As Object, ByVal CustomerId As Object,
                                                      ByVal CompanyName As String, ByVal LanguageCode As Object, ByVal OwnCustomersOnly As Boolean,
                                                      ByVal IncludeCancelled As Boolean, ByVal SubResellerID As Object, ByVal IncludePending As Boolean,
                                                      ByVal StaffRoleId As Object) As DataTable
            ' A 0 CompanyId takes DefaultCompanyId. OwnCompany then turns a 0 there into the
            ' report's own company, so a zero at both levels still ends with a company.
            Dim company As Object = If(General.ToInt(CompanyId) = 0, DefaultCompanyId, CompanyId)
            Dim rows As DataTable = CRMOrganizations(OwnCompany(company), OrganizationName, CustomerName, DisplayName, OwnCustomer(CustomerId), CompanyName,
                                                     OwnCustomersOnly, IncludeCancelled, SubResellerID, IncludePending, StaffRoleId)
            ' This report is not paged: every selected row is built and no row count is returned.
            Return Build("CRMOrganizationUsage", rows,
                         {"DGN1110357", "OrganizationName", GetType(String)}, {"DisplayName", "DisplayName", GetType(String)},
                         {"GN000170", "CustomerName", GetType(String)}, {"SPT002811", "CompanyName", GetType(String)},
                         {"USM0025", "Users", GetType(Integer)})
        End Function

#End Region

        ''' <summary>The company a report call names, or the report's own for 0.</summary>
        Private Function OwnCompany(ByVal CompanyId As Object) As Integer
            ' ToInt decides what counts as 0, and whatever it turns into 0 falls back to
            ' _companyId.
            Return If(General.ToInt(CompanyId) = 0, _companyId, General.ToInt(CompanyId))
        End Function

        ''' <summary>The customer a report call names, or the report's own for 0.</summary>
        Private Function OwnCustomer(ByVal CustomerId As Object) As Integer
            ' Any value that ToInt reads as 0 becomes _customerId. Through ServiceScope's
            ' "@CustomerId <= 0" test, a nonzero own customer then narrows the report to that
            ' customer.
            Return If(General.ToInt(CustomerId) = 0, _customerId, General.ToInt(CustomerId))
        End Function

    End Class

End Namespace
