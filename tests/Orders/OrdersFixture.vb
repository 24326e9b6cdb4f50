Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports Newtonsoft.Json.Linq

''' <summary>
''' The panel's database with what the order tests sell: customer 601 of company 1, the Exchange package 11
''' (30.00 a month, with company 1's markup 10 % and commission 5 %) and its add-on type 21 (10.00 a month); the
''' payment gateways' stand-in (stubs/PaymentGateways, test payments allowed) as the panel's SEPA gateway; the remote
''' agent stand-in as the directory servers of the hosted domain hosted.example; and the API user of ApiFixture.
''' </summary>
Public Class OrdersFixture
    Inherits ApiFixture
    Implements IDisposable

    Public Const CustomerId = 601
    Public Const PackageId = 11
    Public Const AddOnTypeId = 21

    Private ReadOnly _gateways As StandInProcess
    Private ReadOnly _agent As StandInProcess
    Private ReadOnly _store As String = Path.Combine(Path.GetTempPath(), "talrirel-agent-" & Guid.NewGuid().ToString("N") & ".json")

    ''' <summary>The payment gateways' stand-in's address, ending with "/".</summary>
    Public ReadOnly Property GatewaysUrl As String

    ''' <summary>The price rows package 11 and add-on type 21 are ordered at (monthly, payment group 1).</summary>
    Public ReadOnly Property PackagePriceId As Integer
    Public ReadOnly Property AddOnPriceId As Integer

    Public Sub New()
        _gateways = New StandInProcess("payment gateways stand-in", StandInProcess.BuiltDll("PaymentGateways"), "--allow-test-payments")
        GatewaysUrl = $"http://127.0.0.1:{_gateways.Port}/"
        PanelFixture.SetAppSetting("SEPA2019ServiceURL", GatewaysUrl & "sepa/")

        Execute("SET IDENTITY_INSERT HB_tblCustomers ON; INSERT INTO HB_tblCustomers (CustomerId, CompanyId, FirstName, LastName, CompanyName, PrimaryEmail) " &
                "VALUES (@p0, 1, N'Ann', N'Buyer', N'Buyer Ltd', N'ann@buyer.example'); SET IDENTITY_INSERT HB_tblCustomers OFF", CustomerId)
        Execute("SET IDENTITY_INSERT HB_tblPackages ON; INSERT INTO HB_tblPackages (PackageId, CompanyId, PackageTypeId, PackageName) VALUES (@p0, 1, 16, N'Mail Basic'); " &
                "SET IDENTITY_INSERT HB_tblPackages OFF; INSERT INTO HB_tblPackagePrices (PackageId, PGID, CycleId, Price) VALUES (@p0, 1, 4, 30)", PackageId)
        Execute("SET IDENTITY_INSERT HB_tblAddOnTypes ON; INSERT INTO HB_tblAddOnTypes (AddOnTypeId, CompanyId, AddOnTypeName, PackageTypeId) VALUES (@p0, 1, N'Extra mailbox', 16); " &
                "SET IDENTITY_INSERT HB_tblAddOnTypes OFF; INSERT INTO HB_tblAddOnPrices (AddOnTypeId, PGID, CycleId, Price) VALUES (@p0, 1, 4, 10)", AddOnTypeId)
        Execute("INSERT INTO HB_tblResellerMarkups (CompanyId, ItemType, ItemId, Markup, ComissioninPercentage) VALUES (1, 1, @p0, 10, 5)", PackageId)
        _PackagePriceId = CInt(Scalar("SELECT PackagePriceId FROM HB_tblPackagePrices WHERE PackageId = @p0", PackageId))
        _AddOnPriceId = CInt(Scalar("SELECT AddOnPriceId FROM HB_tblAddOnPrices WHERE AddOnTypeId = @p0", AddOnTypeId))

        _agent = New StandInProcess("remote agent stand-in", StandInProcess.BuiltDll("RemoteAgent"), $"--store ""{_store}""")
        Execute("SET IDENTITY_INSERT HB_tblADDomains ON; INSERT INTO HB_tblADDomains (ADDomainId, DomainName, DomainNETBIOS, AgentURL) " &
                "VALUES (9, N'hosted.example', N'HOSTED', @p0); SET IDENTITY_INSERT HB_tblADDomains OFF", $"http://127.0.0.1:{_agent.Port}/")
    End Sub

    ''' <summary>What the directory servers keep (the agent's store).</summary>
    Public Function AgentStore() As String
        Return File.ReadAllText(_store)
    End Function

    ''' <summary>A request to the gateways' stand-in (as a pay page or a test makes it); its JSON answer.</summary>
    Public Function Gateway(path As String, body As JObject) As JObject
        Using client As New WebClient()
            client.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return JObject.Parse(client.UploadString(GatewaysUrl & path, body.ToString()))
        End Using
    End Function

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        _gateways.Dispose()
        DisposeWithAgent(_agent, _store)
    End Sub

    ''' <summary>
    ''' An Exchange subscription of customer 601 with the add-on sold on it, billed monthly on an unpaid invoice
    ''' of the invoice's company whose line runs from 10 days ago to 20 days ahead at the unit price given.
    ''' Returns the subscription and the sold add-on.
    ''' </summary>
    Public Function SellAddOn(quantity As Integer, unitPrice As Double, Optional invoiceCompanyId As Integer = 1) As (SubscriptionId As Integer, SoldAddOnId As Integer)
        Dim subscription = CInt(Scalar("INSERT INTO HB_tblSubscriptions (PackageTypeId, CustomerId, CompanyId, SubscriptionName) VALUES (16, @p0, 1, N'Mail'); " &
                                        "SELECT CAST(SCOPE_IDENTITY() AS INT)", CustomerId))
        Dim sold = CInt(Scalar("INSERT INTO HB_tblSoldAddOns (AddOnTypeId, AccountId, CustomerId, CompanyId, PGID, CycleId, Quantity, Price) " &
                               "VALUES (@p0, @p1, @p2, 1, 1, 4, @p3, @p4); SELECT CAST(SCOPE_IDENTITY() AS INT)", AddOnTypeId, subscription, CustomerId, quantity, unitPrice))
        Dim invoice = CInt(Scalar("INSERT INTO HB_tblInvoices (CompanyId, CustomerId, Amount, InvoiceDate, PGID) VALUES (@p0, @p1, @p2, @p3, 1); " &
                                  "SELECT CAST(SCOPE_IDENTITY() AS INT)", invoiceCompanyId, CustomerId, quantity * unitPrice, Date.Today.AddDays(-10)))
        Execute("INSERT INTO HB_tblInvoiceDetails (InvoiceId, CompanyId, AccountId, PackageTypeId, ItemId, Price, Amount, TotalAmount, InvoicedFromDate, InvoicedToDate, " &
                "CycleId, OInvoicedItemPrice, OInvoicedItemAmount, OInvoicedItemTotal, Quantity) VALUES (@p0, @p1, @p2, 15, @p3, @p4, @p4, @p4, @p5, @p6, 4, @p4, @p4, @p4, @p7)",
                invoice, invoiceCompanyId, sold, AddOnTypeId, unitPrice, Date.Today.AddDays(-10), Date.Today.AddDays(20), quantity)
        Return (subscription, sold)
    End Function

End Class
