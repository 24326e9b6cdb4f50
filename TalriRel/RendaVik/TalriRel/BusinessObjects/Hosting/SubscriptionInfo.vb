Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A subscription of a company's customer as the API lists it: the customer, the plan, the billing and
    ''' the state; and the subscription's resources, their use and its sold add-ons.
    ''' </summary>
    <Serializable()>
    Public Class SubscriptionInfo

#Region "Properties"
        ''' <summary>
        ''' The subscription (HB_tblSubscriptions.Id).
        ''' </summary>
        Public Property HostingId As Integer

        ''' <summary>
        ''' Its service type (Constants.ServiceTypes value).
        ''' </summary>
        Public Property ServiceTypeId As Integer

        Public Property SubscriptionName As String = String.Empty

        Public Property CustomerId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CustomerCompanyName As String = String.Empty
        Public Property CustomerEmail As String = String.Empty

        Public Property PackageId As Integer
        Public Property PackageName As String = String.Empty

        ''' <summary>
        ''' The units, one unit's price per billing cycle and the billing cycle.
        ''' </summary>
        Public Property Quantity As Integer
        Public Property Price As Double
        Public Property BillingCycleId As Integer

        ''' <summary>
        ''' Its status (Constants.ServiceStatus value) and state: pending until provisioned, suspended, cancelled.
        ''' </summary>
        Public Property Status As Integer
        Public Property IsPending As Boolean
        Public Property IsSuspended As Boolean
        Public Property IsCancelled As Boolean

        Public Property CreatedDate As Date
        Public Property Comments As String = String.Empty
#End Region

#Region "Lists"
        ''' <summary>
        ''' The subscriptions of the company's customers that meet the criteria, in the criteria's order and page.
        ''' </summary>
        Public Shared Function GetAllSubscriptions(ByVal CompanyId As Object, ByVal Criteria As SubscriptionCriteria) As List(Of SubscriptionInfo)
            Dim c As SubscriptionCriteria = If(Criteria, New SubscriptionCriteria())
            Dim data As New DataSet()
            DBCore.Subscriptions.GetSubscriptions(data, "Subscriptions", CompanyId, c.CustomerId.ToString(), c.CustomerName, c.CompanyName, c.SubscriptionName,
                c.CustomerEmail, c.ServiceTypeId.ToString(), c.PackageId.ToString(), "-1",
                If(c.FromDate.HasValue, c.FromDate.Value.ToString("yyyy-MM-dd"), String.Empty), If(c.ToDate.HasValue, c.ToDate.Value.ToString("yyyy-MM-dd"), String.Empty),
                c.PageIndex.ToString(), If(c.PageSize > 0, c.PageSize.ToString(), "-1"), c.SortColumn, c.SortDirection, c.SearchText, "-1", "0",
                c.IncludeActive, c.IncludeSuspended, c.IncludePending, c.IncludeCancelled, "0",
                True, True, True, True, True, True, True, True, True, False, False, False, True, True, String.Empty, 0)
            Dim list As New List(Of SubscriptionInfo)
            For Each row As DataRow In data.Tables("Subscriptions").Rows
                list.Add(New SubscriptionInfo With {
                    .HostingId = CInt(row("Id")),
                    .ServiceTypeId = CInt(row("PackageTypeId")),
                    .SubscriptionName = General.ToText(row("SubscriptionName")),
                    .CustomerId = CInt(row("CustomerId")),
                    .CustomerName = (General.ToText(row("FirstName")) & " " & General.ToText(row("LastName"))).Trim(),
                    .CustomerCompanyName = General.ToText(row("CompanyName")),
                    .CustomerEmail = General.ToText(row("PrimaryEmail")),
                    .PackageId = General.ToInt(row("PackageId")),
                    .PackageName = General.ToText(row("PackageName")),
                    .Quantity = General.ToInt(row("Quantity"), 1),
                    .Price = DBCore.Billing.ToDouble(row("Price")),
                    .BillingCycleId = General.ToInt(row("CycleId")),
                    .Status = CInt(row("Status")),
                    .IsPending = CBool(row("IsPending")),
                    .IsSuspended = CBool(row("IsSuspended")),
                    .IsCancelled = CBool(row("IsCancelled")),
                    .CreatedDate = CDate(row("CreatedDate")),
                    .Comments = General.ToText(row("Comments"))})
            Next
            Return list
        End Function
#End Region

#Region "Resources"
        ''' <summary>
        ''' The resources the company's subscription of the package type holds (from its package, its own quantities and its
        ''' add-ons), each with how much is allowed (-1 unlimited) and how much is used (-1 when the panel does
        ''' not count it). Resources it holds none of are left out; none for a subscription of another company.
        ''' </summary>
        Public Shared Function GetSubscriptionAssignedResources(ByVal CompanyId As Integer, ByVal PackageType As String, ByVal HostingId As String) As List(Of ResourceInfo)
            Dim resources As New List(Of ResourceInfo)
            For Each resource As ResourceDetailedInfo In ReadResources(CompanyId, CInt(PackageType), CInt(HostingId), 0)
                resources.Add(New ResourceInfo With {.ResourceId = resource.ResourceId, .ResourceName = resource.ResourceName, .Quantity = resource.Allocated, .Used = resource.Used})
            Next
            Return resources
        End Function

        ''' <summary>
        ''' The resources of the subscription of the package type with their allocation and use, as
        ''' GetSubscriptionAssignedResources reads them. With MailboxResourceType (a mailbox resource, e.g. "285")
        ''' a per-mailbox resource is allocated for each mailbox of that resource the subscription holds.
        ''' </summary>
        Public Shared Function GetSubscriptionUsage(ByVal CompanyId As Integer, ByVal PackageType As Integer, ByVal HostingId As Integer, ByVal MailboxResourceType As String) As List(Of ResourceDetailedInfo)
            Return ReadResources(CompanyId, PackageType, HostingId, General.ToInt(MailboxResourceType))
        End Function

        Private Shared Function ReadResources(ByVal CompanyId As Integer, ByVal PackageType As Integer, ByVal HostingId As Integer, ByVal MailboxResource As Integer) As List(Of ResourceDetailedInfo)
            Dim resources As New List(Of ResourceDetailedInfo)
            Using state As SqlDataReader = DBCore.Subscriptions.GetCompanySubscription(Nothing, CompanyId, HostingId, PackageType)
                If Not state.HasRows Then Return resources
            End Using
            Dim mailboxes As Integer = If(MailboxResource > 0, DBCore.Subscriptions.GetResourceQuota(Nothing, HostingId, MailboxResource), 1)
            For Each row As DataRow In DBCore.Subscriptions.GetResourcesOfPackageType(PackageType).Rows
                Dim id As Integer = CInt(row("ResourceId"))
                Dim allocated As Integer = DBCore.Subscriptions.GetResourceQuota(Nothing, HostingId, id)
                If allocated = 0 Then Continue For
                If MailboxResource > 0 AndAlso id <> MailboxResource AndAlso allocated <> -1 Then allocated = If(mailboxes = -1, -1, allocated * mailboxes)
                resources.Add(New ResourceDetailedInfo With {
                    .ResourceId = id, .ResourceName = General.ToText(row("ResourceName")), .Allocated = allocated,
                    .Used = DBCore.Subscriptions.GetResourceUsage(Nothing, HostingId, id)})
            Next
            Return resources
        End Function
#End Region

#Region "Sold add-ons"
        ''' <summary>
        ''' The add-ons the company sold on the subscription of the package type, cancelled ones too.
        ''' </summary>
        Public Shared Function GetSubscriptionAddons(ByVal CompanyId As Integer, ByVal PackageType As Integer, ByVal HostingId As Integer) As List(Of AddOnInfo)
            Dim addOns As New List(Of AddOnInfo)
            For Each row As DataRow In DBCore.AddOns.GetAccountAddOns(PackageType, HostingId).Rows
                If CInt(row("CompanyId")) <> CompanyId Then Continue For
                addOns.Add(ToAddOnInfo(row))
            Next
            Return addOns
        End Function

        ''' <summary>
        ''' A sold add-on of the company; Nothing when it has none.
        ''' </summary>
        Public Shared Function GetSoldAddonDetail(ByVal CompanyId As Integer, ByVal SoldAddonId As Integer) As AddOnInfo
            Dim table As New DataTable()
            Using reader As SqlDataReader = DBCore.AddOns.GetSoldAddOn(SoldAddonId)
                table.Load(reader)
            End Using
            If table.Rows.Count = 0 OrElse CInt(table.Rows(0)("CompanyId")) <> CompanyId Then Return Nothing
            Return ToAddOnInfo(table.Rows(0))
        End Function

        ''' <summary>
        ''' The Skype for Business users a sold add-on gives (resource 801: its per-unit users times the units sold)
        ''' and the users assigned to it. Nothing when the company has no such sold add-on.
        ''' </summary>
        Public Shared Function GetSoldAddonUsageForLync(ByVal CompanyId As Integer, ByVal SoldAddonId As Integer) As ResourceDetailedInfo
            Const UsersPerUnit As Integer = ServiceMangement.LyncManagement.UsersPerAddonUnitResource
            Dim addOn As AddOnInfo = GetSoldAddonDetail(CompanyId, SoldAddonId)
            If addOn Is Nothing Then Return Nothing
            Dim perUnit As Integer = DBCore.AddOns.GetSoldAddOnResourceInfo(SoldAddonId, UsersPerUnit, CompanyId)
            Dim name As String = General.ToText(General.ExecuteScalar(Nothing, "SELECT ResourceName FROM HB_tblResources WHERE ResourceId = @Id", General.Param("@Id", UsersPerUnit)))
            Return New ResourceDetailedInfo With {
                .ResourceId = UsersPerUnit, .ResourceName = name, .Allocated = If(perUnit = -1, -1, perUnit * addOn.Quantity),
                .Used = DBCore.OCS.GetLyncUsersBySoldAddonId(SoldAddonId).Rows.Count}
        End Function

        Private Shared Function ToAddOnInfo(ByVal Row As DataRow) As AddOnInfo
            Return New AddOnInfo With {
                .AddOnId = CInt(Row("AddOnTypeId")),
                .AddOnName = General.ToText(Row("AddOnTypeName")),
                .Description = If(Row.Table.Columns.Contains("Description"), General.ToText(Row("Description")), String.Empty),
                .ServiceTypeId = If(Row.Table.Columns.Contains("PackageTypeId"), General.ToInt(Row("PackageTypeId")), 0),
                .SoldAddOnId = CInt(Row("SoldAddOnId")),
                .SubscriptionId = CInt(Row("AccountId")),
                .Quantity = CInt(Row("Quantity")),
                .Price = DBCore.Billing.ToDouble(Row("Price")),
                .BillingCycleId = CInt(Row("CycleId")),
                .PaymentGroupId = CInt(Row("PGID")),
                .Status = CInt(Row("Status")),
                .IsCancelled = CBool(Row("IsCancelled")),
                .SoldDate = CDate(Row("CreatedDate"))}
        End Function
#End Region

    End Class

End Namespace
