Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class SystemSettings

#Region "Dashboard"

        ''' <summary>
        ''' True when the staff member's role grants the permission (see AccessAllowedList). A customer
        ''' (no employee) holds no staff permission.
        ''' </summary>
        Public Shared Function AccessAllowed(ByVal EmployeeId As Object, ByVal PermissionId As String) As Boolean
            Return AccessAllowedList(EmployeeId).Contains("," & General.ToInt(PermissionId) & ",")
        End Function

        ''' <summary>
        ''' The company a dashboard count covers: a sub-reseller (SubResellerId: the signed-in sub-reseller
        ''' employee, "0" for none) sees only its own company; "-1" (or blank) stands for every company and
        ''' gives 0.
        ''' </summary>
        Private Shared Function CountedCompany(ByVal CompanyId As Object, ByVal SubResellerId As Object) As Integer
            If General.ToInt(SubResellerId) > 0 Then
                Return General.ToInt(General.ExecuteScalar(Nothing,
                    "SELECT CompanyId FROM HB_tblEmployees WHERE EmployeeId = @EmployeeId",
                    General.Param("@EmployeeId", General.ToInt(SubResellerId))))
            End If
            Dim company As Integer = General.ToInt(CompanyId, -1)
            Return If(company > 0, company, 0)
        End Function

        ''' <summary>
        ''' The number of active reseller companies the company sells to ("-1": of every company). The
        ''' staff role does not narrow the count.
        ''' </summary>
        Public Shared Function GetTotalResellerCustomers(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Dim company As Integer = CountedCompany(CompanyId, SubResellerId)
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblCompanies WHERE IsActive = 1 AND CompanyId <> 1 AND (@CompanyId = 0 OR ParentCompanyId = @CompanyId)",
                General.Param("@CompanyId", company)))
        End Function

        ''' <summary>
        ''' The number of the company's end customers still customers (not the accounts that stand for a
        ''' reseller company, OwnerId 0).
        ''' </summary>
        Public Shared Function GetTotalEndCustomers(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Dim company As Integer = CountedCompany(CompanyId, SubResellerId)
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblCustomers WHERE StillCustomer = 1 AND OwnerId = 0 AND (@CompanyId = 0 OR CompanyId = @CompanyId)",
                General.Param("@CompanyId", company)))
        End Function

        ''' <summary>
        ''' The number of the company's active subscriptions (neither pending, suspended nor cancelled) of
        ''' the services switched on by the flags.
        ''' </summary>
        Public Shared Function GetTotalSubscriptions(ByVal CompanyId As Object, ByVal Exchange As Boolean, ByVal Lync As Boolean, ByVal SubResellerId As Object,
                                                     ByVal CRM As Boolean, ByVal SharePoint As Boolean, ByVal StaffRoleId As Object,
                                                     ByVal WebHosting As Boolean, ByVal MiscHosting As Boolean, ByVal ActiveDirectory As Boolean,
                                                     ByVal DedicatedHosting As Boolean, ByVal SSL As Boolean, ByVal DomainNames As Boolean,
                                                     ByVal VPS As Boolean, ByVal Office365 As Boolean, ByVal RDS As Boolean,
                                                     ByVal WorkFolders As Boolean, ByVal SIPHosting As Boolean, ByVal SIPTrunking As Boolean) As Integer
            Dim types As New List(Of Integer)
            Dim add = Sub(flag As Boolean, type As Utility.Constants.PackageTypes)
                          If flag AndAlso Not types.Contains(type) Then types.Add(type)
                      End Sub
            add(Exchange, Utility.Constants.PackageTypes.Exchange)
            add(Lync, Utility.Constants.PackageTypes.Lync)
            add(CRM, Utility.Constants.PackageTypes.CRM)
            add(SharePoint, Utility.Constants.PackageTypes.SharePoint)
            add(WebHosting, Utility.Constants.PackageTypes.WebHosting)
            add(MiscHosting, Utility.Constants.PackageTypes.MiscHosting)
            add(ActiveDirectory, Utility.Constants.PackageTypes.ActiveDirectory)
            add(DedicatedHosting, Utility.Constants.PackageTypes.DedicatedHosting)
            add(SSL, Utility.Constants.PackageTypes.SSLCertificate)
            add(DomainNames, Utility.Constants.PackageTypes.DomainNames)
            add(VPS, Utility.Constants.PackageTypes.VPS)
            add(Office365, Utility.Constants.PackageTypes.Office365)
            add(RDS, Utility.Constants.PackageTypes.RDS)
            add(WorkFolders, Utility.Constants.PackageTypes.Workfolders)
            add(SIPHosting OrElse SIPTrunking, Utility.Constants.PackageTypes.SIPHosting)
            If types.Count = 0 Then Return 0

            Dim parameters As New List(Of SqlParameter) From {General.Param("@CompanyId", CountedCompany(CompanyId, SubResellerId))}
            Dim names As New List(Of String)
            For Each type As Integer In types
                names.Add("@Type" & names.Count)
                parameters.Add(General.Param(names(names.Count - 1), type))
            Next
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblSubscriptions WHERE IsCancelled = 0 AND IsPending = 0 AND IsSuspended = 0 " &
                "AND (@CompanyId = 0 OR CompanyId = @CompanyId) AND PackageTypeId IN (" & String.Join(", ", names) & ")",
                parameters.ToArray()))
        End Function

        ''' <summary>
        ''' The number of the company's invoices (HB_tblInvoices).
        ''' </summary>
        Public Shared Function GetTotalInvoices(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblInvoices WHERE (@CompanyId = 0 OR CompanyId = @CompanyId)",
                General.Param("@CompanyId", CountedCompany(CompanyId, SubResellerId))))
        End Function

        ''' <summary>
        ''' The number of payments the company's customers made (HB_tblInvoicePayments).
        ''' </summary>
        Public Shared Function GetTotalPayments(ByVal CompanyId As Object, ByVal SubResellerId As Object, ByVal StaffRoleId As Object) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblInvoicePayments WHERE (@CompanyId = 0 OR CompanyId = @CompanyId)",
                General.Param("@CompanyId", CountedCompany(CompanyId, SubResellerId))))
        End Function

        ''' <summary>
        ''' The number of the company's open help-desk tickets the staff member handles: assigned to him or
        ''' to nobody.
        ''' </summary>
        Public Shared Function GetTotalOpenTickets(ByVal CompanyId As Object, ByVal EmployeeId As Object) As Integer
            Return CountTickets(CompanyId, EmployeeId, False)
        End Function

        ''' <summary>
        ''' The number of the company's closed help-desk tickets the staff member handled: assigned to him
        ''' or to nobody.
        ''' </summary>
        Public Shared Function GetTotalClosedTickets(ByVal CompanyId As Object, ByVal EmployeeId As Object) As Integer
            Return CountTickets(CompanyId, EmployeeId, True)
        End Function

        Private Shared Function CountTickets(ByVal CompanyId As Object, ByVal EmployeeId As Object, ByVal Closed As Boolean) As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblTickets WHERE CompanyId = @CompanyId AND IsClosed = @IsClosed " &
                "AND (AssignedEmployeeId = 0 OR AssignedEmployeeId = @EmployeeId)",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@IsClosed", If(Closed, 1, 0)),
                General.Param("@EmployeeId", General.ToInt(EmployeeId))))
        End Function

        ''' <summary>
        ''' Fills the named table of the DataSet with one row of usage counts for the dashboard: WebCount,
        ''' DBCount, DBUserCount and PleskDomainsCount (web hosting), DomainNameCount, ADOrgCount and
        ''' ADUserCount (hosted Active Directory), CRMOrgCount/CRMUserCount, ExchOrgCount/ExchMBCount,
        ''' SPOrgCount/SPUserCount, OCSOrgCount/OCSUserCount (the collected usage of the organisations,
        ''' HB_tblOrganizationUsage), VPSCount, O365Count, WFHOrgCount, WorkFoldersCount, RDSOrgCount,
        ''' SIPAccountsCount and HVoiceAccountsCount (active subscriptions), of the company and customer
        ''' ("-1": any).
        ''' </summary>
        Public Shared Sub GetUsageCountForReports(ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal SubResellerId As Object,
                                                  ByVal Ds As DataSet, ByVal TableName As String, ByVal StaffRoleId As Object)
            Const usageScope As String = "(@CompanyId = 0 OR u.CompanyId = @CompanyId) AND (@CustomerId = 0 OR u.CustomerId = @CustomerId)"
            Const subscriptionScope As String = "s.IsCancelled = 0 AND (@CompanyId = 0 OR s.CompanyId = @CompanyId) AND (@CustomerId = 0 OR s.CustomerId = @CustomerId)"
            Dim usage = Function(column As String, type As Utility.Constants.PackageTypes, columnName As String) As String
                            Return "(SELECT " & column & " FROM HB_tblOrganizationUsage u WHERE u.PackageTypeId = " & CInt(type) & " AND " & usageScope & ") AS " & columnName
                        End Function
            Dim subscriptions = Function(type As Utility.Constants.PackageTypes, columnName As String) As String
                                    Return "(SELECT COUNT(*) FROM HB_tblSubscriptions s WHERE s.PackageTypeId = " & CInt(type) & " AND " & subscriptionScope & ") AS " & columnName
                                End Function
            Dim customer As Integer = General.ToInt(CustomerId, -1)
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT " & String.Join(", ", {
                    usage("COUNT(*)", Utility.Constants.PackageTypes.WebHosting, "WebCount"),
                    usage("ISNULL(SUM(u.Databases), 0)", Utility.Constants.PackageTypes.WebHosting, "DBCount"),
                    usage("ISNULL(SUM(u.DatabaseUsers), 0)", Utility.Constants.PackageTypes.WebHosting, "DBUserCount"),
                    usage("ISNULL(SUM(u.Domains), 0)", Utility.Constants.PackageTypes.WebHosting, "PleskDomainsCount"),
                    subscriptions(Utility.Constants.PackageTypes.DomainNames, "DomainNameCount"),
                    "(SELECT COUNT(*) FROM HB_tblHostedOrganizations u WHERE " & usageScope & ") AS ADOrgCount",
                    "(SELECT COUNT(*) FROM HB_tblADUsers a INNER JOIN HB_tblHostedOrganizations u ON u.HostedOrgId = a.HostedOrgId WHERE " & usageScope & ") AS ADUserCount",
                    usage("COUNT(*)", Utility.Constants.PackageTypes.CRM, "CRMOrgCount"),
                    usage("ISNULL(SUM(u.Users), 0)", Utility.Constants.PackageTypes.CRM, "CRMUserCount"),
                    usage("COUNT(*)", Utility.Constants.PackageTypes.Exchange, "ExchOrgCount"),
                    usage("ISNULL(SUM(u.Mailboxes), 0)", Utility.Constants.PackageTypes.Exchange, "ExchMBCount"),
                    usage("COUNT(*)", Utility.Constants.PackageTypes.SharePoint, "SPOrgCount"),
                    usage("ISNULL(SUM(u.Users), 0)", Utility.Constants.PackageTypes.SharePoint, "SPUserCount"),
                    usage("COUNT(*)", Utility.Constants.PackageTypes.Lync, "OCSOrgCount"),
                    usage("ISNULL(SUM(u.Users), 0)", Utility.Constants.PackageTypes.Lync, "OCSUserCount"),
                    subscriptions(Utility.Constants.PackageTypes.VPS, "VPSCount"),
                    subscriptions(Utility.Constants.PackageTypes.Office365, "O365Count"),
                    subscriptions(Utility.Constants.PackageTypes.WorkFromHome, "WFHOrgCount"),
                    subscriptions(Utility.Constants.PackageTypes.Workfolders, "WorkFoldersCount"),
                    subscriptions(Utility.Constants.PackageTypes.RDS, "RDSOrgCount"),
                    subscriptions(Utility.Constants.PackageTypes.SIPHosting, "SIPAccountsCount"),
                    subscriptions(Utility.Constants.PackageTypes.HostedVoice, "HVoiceAccountsCount")}),
                General.Param("@CompanyId", CountedCompany(CompanyId, SubResellerId)),
                General.Param("@CustomerId", If(customer > 0, customer, 0)))
        End Sub

#End Region

    End Class

End Namespace
