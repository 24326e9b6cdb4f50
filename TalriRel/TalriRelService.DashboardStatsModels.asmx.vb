' Builds dashboard statistics data for the web service class. FillResellerCommissionSummary reads
' a reseller commission table and returns a JObject with a single header row of localized column
' titles and one body row per table row, each amount formatted as text with its currency symbol.
' StatDetail, StatsCategory and Stats are plain containers: labelled stat entries are grouped into
' categories, and Stats holds the category list next to a JObject slot for a commission summary.
' MailboxFullAccessSettings carries a recipient and an auto-mapping flag.
Imports RendaVik.TalriRel.BusinessObjects.Settings
Imports RendaVik.TalriRel.BusinessObjects.WHMCS
Imports RendaVik.TalriRel.DBCore.WHMCS
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DataModels.Exchange
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DataModels.CRM
Imports Newtonsoft.Json.Linq
Imports RendaVik.TalriRel.DataModels
Imports System.Collections.Generic
Imports System
Imports System.Data
Imports RendaVik.TalriRel.BusinessObjects.Google
Imports System.Web.Script.Serialization
Imports RendaVik.TalriRel.RemoteServer
Imports Google.Authenticator
Imports BusinessObjects.Hosting.SaaSHosting
Imports RendaVik.O365.DataModels.Entities.CSP.Customer
Imports System.Web.UI
Imports RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements
Imports BusinessObjects.Hosting
Imports BusinessObjects.O365.CSP
Imports RendaVik.O365.DataModels.Entities.CSP.Products
Imports RendaVik.O365.DataModels.Entities.CSP.Order
Imports BusinessObjects.Products
Imports BusinessObjects.Users
Imports BusinessObjects.Domain
Imports BusinessObjects.O365.RemotePowerShell

Partial Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' If anything throws while fetching or building, the Catch ends the work and the object is
    ''' returned as built so far. It can be empty, have only tableHeaderArray, or have both arrays.
    ''' </summary>
    Private Shared Function FillResellerCommissionSummary(CompanyID As String) As JObject
        Dim dt As New DataTable

        Dim jobjStatsSummary As New JObject



        Try

            ' The last two arguments come from shared Helper state, so the rows returned depend on
            ' the sub-reseller and staff role set there at call time.
            dt = ResellerHosting.GetResellerComissionSummary(CompanyID, "0", String.Empty, Helper.SubResellerId, Helper.StaffRoleId)

            ' The header is an array holding one object whose keys match the body row keys, so a
            ' client can look up each column title by key. The exception is PaymentGroup, which
            ' titles the body's PGName value.
            Dim jarTableHeader As New JArray()

            Dim jobjResellerCommissionRow As New JObject()

            jobjResellerCommissionRow.Add(New JProperty("PaymentGroup", Resources.Content.GN0000196))
            jobjResellerCommissionRow.Add(New JProperty("TotalIncome", Resources.Content.USM0098))
            jobjResellerCommissionRow.Add(New JProperty("Bonuses", Resources.Content.GN0000319))
            jobjResellerCommissionRow.Add(New JProperty("Deductions", Resources.Content.USM0105))
            jobjResellerCommissionRow.Add(New JProperty("NetIncome", Resources.Content.USM0100))
            jobjResellerCommissionRow.Add(New JProperty("Payments", Resources.Content.GN000120))
            jobjResellerCommissionRow.Add(New JProperty("Balance", Resources.Content.GN0000693))

            jarTableHeader.Add(jobjResellerCommissionRow)

            jobjStatsSummary.Add(New JProperty("tableHeaderArray", jarTableHeader))

            Dim jarTableBody As New JArray()

            ' An empty table still yields an empty tableBodyArray, so a client sees the header
            ' with no rows.
            For Each row In dt.Rows

                ' FormatNumber with defaults gives two decimals and digit grouping per the current
                ' culture. For example, TotalIncome 1234.5 with symbol "$" becomes "$ 1,234.50"
                ' under en-US. Payments and Balance read the AmountPaid and BalanceAmount columns.
                Dim TotalIncome As String = row("CurrencySymbol") & " " & FormatNumber(RendaVik.TalriRel.Utility.Utility.RoundTo2(row("TotalIncome")))
                Dim Bonuses As String = row("CurrencySymbol") & " " & FormatNumber(RendaVik.TalriRel.Utility.Utility.RoundTo2(row("Bonuses")))
                Dim Deductions As String = row("CurrencySymbol") & " " & FormatNumber(RendaVik.TalriRel.Utility.Utility.RoundTo2(row("Deductions")))
                Dim NetIncome As String = row("CurrencySymbol") & " " & FormatNumber(RendaVik.TalriRel.Utility.Utility.RoundTo2(row("NetIncome")))
                Dim Payments As String = row("CurrencySymbol") & " " & FormatNumber(RendaVik.TalriRel.Utility.Utility.RoundTo2(row("AmountPaid")))
                Dim Balance As String = row("CurrencySymbol") & " " & FormatNumber(RendaVik.TalriRel.Utility.Utility.RoundTo2(row("BalanceAmount")))
                ' A DBNull PGName cannot convert to String. The exception goes to the Catch, so no
                ' tableBodyArray is added.
                Dim PackageName As String = row("PGName")

                Dim jobjResellerCommPaymentGroupwise As New JObject()


                jobjResellerCommPaymentGroupwise.Add(New JProperty("TotalIncome", TotalIncome))
                jobjResellerCommPaymentGroupwise.Add(New JProperty("Bonuses", Bonuses))
                jobjResellerCommPaymentGroupwise.Add(New JProperty("Deductions", Deductions))
                jobjResellerCommPaymentGroupwise.Add(New JProperty("NetIncome", NetIncome))
                jobjResellerCommPaymentGroupwise.Add(New JProperty("Payments", Payments))
                jobjResellerCommPaymentGroupwise.Add(New JProperty("Balance", Balance))
                jobjResellerCommPaymentGroupwise.Add(New JProperty("PGName", PackageName))


                jarTableBody.Add(jobjResellerCommPaymentGroupwise)


            Next

            ' The body is attached only after every row has been built, so a failure on any row
            ' drops all of them.
            jobjStatsSummary.Add(New JProperty("tableBodyArray", jarTableBody))


        Catch ex As Exception
        End Try

        Return jobjStatsSummary

    End Function

#Region "UpgradeNow"
    ''' <summary>
    ''' Holds a mailbox full-access grant as a recipient plus a flag for automatic mapping.
    ''' </summary>
    Public Class MailboxFullAccessSettings

        Dim _recipient As String
        Public Property Recipient() As String
            Get
                Return _recipient
            End Get
            Set(ByVal value As String)
                _recipient = value
            End Set
        End Property
        Dim _automapienabled As Boolean
        Public Property AutoMapiEnabled() As Boolean
            Get
                Return _automapienabled
            End Get
            Set(ByVal value As Boolean)
                _automapienabled = value
            End Set
        End Property


        ''' <summary>
        ''' The defaults mean an unset instance has an empty recipient and mapping turned off.
        ''' </summary>
        Sub New()
            Recipient = String.Empty
            AutoMapiEnabled = False
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' All four fields start as empty strings, so an entry built with the parameterless constructor
    ''' has no nulls. The four-argument constructor sets them all in one call.
    ''' </summary>
    Public Class StatDetail
        Public Label As String = ""
        Public Value As String = ""
        Public Link As String = ""
        Public IconClass As String = ""

        Sub New()
        End Sub
        Sub New(Label As String, Value As String, Link As String, IconClass As String)
            Me.Label = Label
            Me.Value = Value
            Me.Link = Link
            Me.IconClass = IconClass
        End Sub
    End Class

    Private Class StatsCategory
        Public Label As String
        Public Stats As New List(Of StatDetail)
        ''' <summary>
        ''' Initialize resets only Label and leaves any entries already in Stats.
        ''' </summary>
        Sub Initialize()
            Label = ""
        End Sub
    End Class

    ''' <summary>
    ''' Both members are created with the instance, so the category list and the summary object
    ''' start empty rather than Nothing.
    ''' </summary>
    Private Class Stats
        Public categories As New List(Of StatsCategory)
        Public resellerCommissionSummary As New JObject()
    End Class


End Class
