Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An add-on (add-on type, HB_tblAddOnTypes) offered with a plan, a TLD or a subscription. A company
    ''' sells its own add-on types and its parent company's.
    ''' </summary>
    <Serializable()>
    Public Class AddOnInfo

#Region "Properties"
        ''' <summary>
        ''' The add-on type's id (HB_tblAddOnTypes.AddOnTypeId), the id an add-on is ordered by.
        ''' </summary>
        Public Property AddOnId As Integer

        Public Property AddOnName As String = String.Empty

        Public Property Description As String = String.Empty

        ''' <summary>
        ''' The service type (package type) the add-on is sold with.
        ''' </summary>
        Public Property ServiceTypeId As Integer

        ''' <summary>
        ''' The add-on type's id, as the WHMCS order code filters sold add-ons by it.
        ''' </summary>
        Public ReadOnly Property GetAddOnTypeId As Integer
            Get
                Return AddOnId
            End Get
        End Property
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The condition on an add-on type row "a" that company @CompanyId sells it.
        ''' </summary>
        Private Const SoldByCompany As String = "(a.CompanyId = @CompanyId OR a.CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))"

        ''' <summary>
        ''' The active add-ons the company offers with a plan (ServiceTypeId of any service but domain
        ''' names: PackageId is the plan) or with a TLD (ServiceTypeId 10: PackageId is the TLD id) that
        ''' are priced in the payment group (0: in any), by name.
        ''' </summary>
        Public Shared Function GetList(ByVal CompanyId As Integer, ByVal PackageId As Integer, ByVal PaymentGroupId As Integer, ByVal ServiceTypeId As Integer) As List(Of AddOnInfo)
            Dim offeredWith As String
            If ServiceTypeId = Constants.ServiceTypes.DomainHosting Then
                offeredWith = "SELECT AddOnTypeId FROM HB_tblDomainTLDAddOns WHERE TLDID = @PackageId"
            Else
                offeredWith = "SELECT AddOnTypeId FROM HB_tblPackageAddOns WHERE PackageId = @PackageId AND " &
                    "(CompanyId = @CompanyId OR CompanyId IN (SELECT ParentCompanyId FROM HB_tblCompanies WHERE CompanyId = @CompanyId))"
            End If
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT a.AddOnTypeId, a.AddOnTypeName, a.Description, a.PackageTypeId FROM HB_tblAddOnTypes a " &
                "WHERE a.IsActive = 1 AND a.AddOnTypeId IN (" & offeredWith & ") AND " & SoldByCompany & " " &
                "AND a.AddOnTypeId IN (SELECT AddOnTypeId FROM HB_tblAddOnPrices WHERE (@PGID = 0 OR PGID = @PGID) AND IsActive = 1) ORDER BY a.AddOnTypeName, a.AddOnTypeId",
                DBCore.General.Param("@PackageId", PackageId),
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@PGID", PaymentGroupId))
                Return DBCore.General.ReadList(reader, Function(row) New AddOnInfo With {
                    .AddOnId = CInt(row("AddOnTypeId")),
                    .AddOnName = DBCore.General.ToText(row("AddOnTypeName")),
                    .Description = DBCore.General.ToText(row("Description")),
                    .ServiceTypeId = CInt(row("PackageTypeId"))})
            End Using
        End Function

        ''' <summary>
        ''' The add-ons the company offers with the plan of one of its subscriptions (HostingId, of the
        ''' service type), as GetList lists them. Empty when the company has no such subscription.
        ''' </summary>
        Public Shared Function GetListBySubscriptionId(ByVal CompanyId As Integer, ByVal HostingId As Integer, ByVal PaymentGroupId As Integer, ByVal ServiceType As Constants.ServiceTypes) As List(Of AddOnInfo)
            Dim packageId As Object = DBCore.General.ExecuteScalar(Nothing,
                "SELECT sp.PackageId FROM HB_tblSubscriptions s INNER JOIN HB_tblSoldPackages sp ON sp.SoldPackageId = s.SoldPackageId " &
                "WHERE s.Id = @Id AND s.CompanyId = @CompanyId AND s.PackageTypeId = @PackageTypeId",
                DBCore.General.Param("@Id", HostingId),
                DBCore.General.Param("@CompanyId", CompanyId),
                DBCore.General.Param("@PackageTypeId", CInt(ServiceType)))
            If packageId Is Nothing Then Return New List(Of AddOnInfo)
            Return GetList(CompanyId, CInt(packageId), PaymentGroupId, ServiceType)
        End Function

        ''' <summary>
        ''' The payment groups an add-on the company sells is priced in, the default first. Empty when
        ''' the company does not sell it.
        ''' </summary>
        Public Shared Function GetPaymentGroupsOfAddOn(ByVal AddOnId As Integer, ByVal CompanyId As Integer) As List(Of PaymentGroup)
            If Not IsSoldBy(AddOnId, CompanyId) Then Return New List(Of PaymentGroup)
            Using reader As SqlDataReader = DBCore.AddOns.GetAddonPaymentGroups(AddOnId)
                Return PaymentGroup.ReadAll(reader)
            End Using
        End Function

        ''' <summary>
        ''' The prices of an add-on the company sells in a payment group, by billing cycle (CycleId: the
        ''' AddOnPriceId to order with). Empty when it has none there or the company does not sell it.
        ''' </summary>
        Public Shared Function GetBillingCycleOfAddOn(ByVal AddOnId As Integer, ByVal PaymentGroupId As Integer, ByVal CompanyId As Integer) As List(Of BillingCycle)
            Using reader As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT ap.AddOnPriceId AS PriceId, ap.CycleId, bc.CycleName, ap.PGID, ap.SetupPrice, ap.Price, 0 AS Discount " &
                "FROM HB_tblAddOnPrices ap INNER JOIN HB_tblAddOnTypes a ON a.AddOnTypeId = ap.AddOnTypeId " &
                "INNER JOIN HB_tblBillingCycles bc ON bc.CycleId = ap.CycleId " &
                "WHERE ap.AddOnTypeId = @AddOnTypeId AND ap.PGID = @PGID AND ap.IsActive = 1 AND " & SoldByCompany & " ORDER BY ap.CycleId",
                DBCore.General.Param("@AddOnTypeId", AddOnId),
                DBCore.General.Param("@PGID", PaymentGroupId),
                DBCore.General.Param("@CompanyId", CompanyId))
                Return BillingCycle.ReadAll(reader)
            End Using
        End Function

        Private Shared Function IsSoldBy(ByVal AddOnId As Integer, ByVal CompanyId As Integer) As Boolean
            Return DBCore.General.ToInt(DBCore.General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblAddOnTypes a WHERE a.AddOnTypeId = @AddOnTypeId AND " & SoldByCompany,
                DBCore.General.Param("@AddOnTypeId", AddOnId),
                DBCore.General.Param("@CompanyId", CompanyId))) > 0
        End Function
#End Region

    End Class

End Namespace
