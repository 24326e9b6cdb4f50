Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports System.Data.SqlClient
Partial Public Class Helper

    ''' <summary>
    ''' HandleProratedBill will calculate bill based on a prorated factor
    ''' </summary>
    ''' <param name="PackageId">Product Id</param>
    ''' <param name="CompanyId">Company Id</param>
    ''' <param name="CycleId">Cycle Id in which the product will be billed </param>
    ''' <param name="SetupPrice">Setup Price</param>
    ''' <param name="Price">Price</param>
    ''' <param name="Discount">Percentage Discount</param>
    ''' <param name="DayToBill">Day on which the income comes</param>
    ''' <param name="OrderDate">Order Date</param>
    ''' <returns>Returns the prorated bill followed by commission, markup, price and income</returns>
    Public Shared Function HandleProratedBill(ByVal PackageId As String, ByVal CompanyId As String, ByVal CycleId As Integer, ByVal SetupPrice As Double, ByVal Price As Double, ByVal Discount As Double, ByVal DayToBill As Integer, ByVal OrderDate As Date, Optional ByVal Cmd As SqlCommand = Nothing) As String()
        ' Works out the prorated bill for a product. It then appends the product's commission and
        ' markup rates, the recurring price and the income for non-reseller companies.
        Dim Comission As Double = 0
        Dim Markup As Double = 0
        Dim Bill() As String
        Dim Comission_tmp As Double = 0
        Dim Markup_tmp As Double = 0
        Dim dr As SqlDataReader
        Dim ResellerType As Boolean = False

        ' When Cmd is supplied, every lookup in this method goes through it. Otherwise the
        ' overloads that take no command are used.
        If Cmd IsNot Nothing Then
            dr = SystemSettings.GetCompany(Cmd, CompanyId)
        Else
            dr = SystemSettings.GetCompany(CompanyId)
        End If
        ' A company row must exist. Reading ResellerType from a reader with no row throws rather
        ' than falling back to False.
        dr.Read()
        ResellerType = dr("ResellerType")

        ' Each reader is closed before the next lookup starts, because a connection without
        ' multiple active result sets allows only one open reader.
        dr.Close()
        If Not ResellerType Then

            If Cmd IsNot Nothing Then
                dr = Products.GetProduct(Cmd, PackageId, CompanyId)
            Else

                dr = Products.GetProduct(PackageId, CompanyId)
            End If
            dr.Read()
            Markup = dr("Markup")
            Comission = dr("ComissioninPercentage")
            dr.Close()

            Comission_tmp = Comission
            Markup_tmp = Markup
            Bill = Utility.ProratedBill(CycleId, SetupPrice, Price, Discount, DayToBill, OrderDate, SystemSettings.GetAddNextCycleInProratedBillSetting(CompanyId))
            ' The code treats Bill(4) as including the setup charge. Subtracting SetupPrice leaves
            ' the prorated recurring amount, so markup and commission are never taken on setup.
            ' Bill(4) is a string, and the subtraction converts it to Double.
            Price = Bill(4) - SetupPrice
            ' Markup_tmp is a percentage that is already inside Price, so this takes it back out.
            ' With Price 110 and Markup 10, the markup is 110 * 10 / (100 + 10) = 10, leaving a
            ' base of 100.
            Markup = Utility.RoundTo2((Price * Markup_tmp) / (100 + Markup_tmp))
            ' Commission is a percentage of the price without markup. Using the numbers above and
            ' a rate of 5, (110 - 10) * 5 / 100 = 5, so the income stored in Bill(9) is 10 + 5 =
            ' 15.
            Comission = Utility.RoundTo2(((Price - Markup) * Comission_tmp) / 100)
        Else
            ' For reseller companies the rates and the income stay 0. Slot 8 then holds the Price
            ' argument as passed, not the prorated amount.
            Bill = Utility.ProratedBill(CycleId, SetupPrice, Price, Discount, DayToBill, OrderDate, SystemSettings.GetAddNextCycleInProratedBillSetting(CompanyId))
        End If
        ' ReDim Preserve keeps the slots ProratedBill returned and extends the array to index 9.
        ' Slots 6 and 7 receive the rates as percentages, not amounts. Only slot 9 is money
        ' earned.
        ReDim Preserve Bill(9)
        Bill(6) = Comission_tmp
        Bill(7) = Markup_tmp
        Bill(8) = Price
        Bill(9) = Utility.RoundTo2(Markup + Comission)

        Return Bill
    End Function

    ''' <summary>
    ''' HandleProratedBillAddon will calculate an addon bill based on a prorated factor
    ''' </summary>
    ''' <param name="AddonTypeId">Addon Type Id</param>
    ''' <param name="CompanyId">Company Id</param>
    ''' <param name="CycleId">Cycle Id in which the product will be billed </param>
    ''' <param name="SetupPrice">Setup Price</param>
    ''' <param name="Price">Price</param>
    ''' <param name="Discount">Percentage Discount</param>
    ''' <param name="DayToBill">Day on which the income comes</param>
    ''' <param name="OrderDate">Order Date</param>
    ''' <returns>Returns the prorated bill followed by commission, markup, price and income</returns>
    Public Shared Function HandleProratedBillAddon(ByVal AddonTypeId As String, ByVal CompanyId As String, ByVal CycleId As Integer, ByVal SetupPrice As Double, ByVal Price As Double, ByVal Discount As Double, ByVal DayToBill As Integer, ByVal OrderDate As Date, Optional ByVal Cmd As SqlCommand = Nothing) As String()
        ' Same steps as HandleProratedBill, with the rates read from the add-on type instead of
        ' the product. A change to one should be made to both.
        Dim Comission As Double = 0
        Dim Markup As Double = 0
        Dim Bill() As String
        Dim Comission_tmp As Double = 0
        Dim Markup_tmp As Double = 0
        Dim dr As SqlDataReader
        Dim ResellerType As Boolean = False

        If Cmd IsNot Nothing Then
            dr = SystemSettings.GetCompany(Cmd, CompanyId)
        Else
            dr = SystemSettings.GetCompany(CompanyId)
        End If
        dr.Read()
        ResellerType = dr("ResellerType")

        dr.Close()
        If Not ResellerType Then

            If Cmd IsNot Nothing Then
                dr = AddOns.GetAddonType(Cmd, AddonTypeId, CompanyId)
            Else

                dr = AddOns.GetAddonType(AddonTypeId, CompanyId)
            End If
            dr.Read()
            Markup = dr("Markup")
            Comission = dr("ComissioninPercentage")
            dr.Close()

            Comission_tmp = Comission
            Markup_tmp = Markup
            Bill = Utility.ProratedBill(CycleId, SetupPrice, Price, Discount, DayToBill, OrderDate, SystemSettings.GetAddNextCycleInProratedBillSetting(CompanyId))
            Price = Bill(4) - SetupPrice
            Markup = Utility.RoundTo2((Price * Markup_tmp) / (100 + Markup_tmp))
            Comission = Utility.RoundTo2(((Price - Markup) * Comission_tmp) / 100)
        Else
            Bill = Utility.ProratedBill(CycleId, SetupPrice, Price, Discount, DayToBill, OrderDate, SystemSettings.GetAddNextCycleInProratedBillSetting(CompanyId))
        End If
        ReDim Preserve Bill(9)
        Bill(6) = Comission_tmp
        Bill(7) = Markup_tmp
        Bill(8) = Price
        Bill(9) = Utility.RoundTo2(Markup + Comission)

        Return Bill
    End Function

    ''' <summary>
    ''' HandleCommissionResellerBill will calculate individual bill for a product
    ''' </summary>
    ''' <param name="PackageId">Product Id</param>
    ''' <param name="CompanyId">Company Id</param>
    ''' <param name="CycleId">Cycle Id in which the product will be billed</param>
    ''' <param name="SetupPrice">Setup Price</param>
    ''' <param name="Price">Price</param>
    ''' <param name="Discount">Percentage Discount</param>
    ''' <returns>Returns an array containing commission, markup, price and income</returns>
    Public Shared Function HandleCommissionResellerBill(ByVal PackageId As String, ByVal CompanyId As String, ByVal CycleId As Integer, ByVal SetupPrice As Double, ByVal Price As Double, ByVal Discount As Double, Optional ByVal Cmd As SqlCommand = Nothing) As String()
        ' Works out the income on a price that already includes markup, without proration. The
        ' result holds the commission rate in 0, the markup rate in 1, the price in 2 and the
        ' income in 3.
        Dim Comission As Double = 0
        Dim Markup As Double = 0
        Dim Bill(3) As String
        Dim Comission_tmp As Double = 0
        Dim Markup_tmp As Double = 0
        Dim dr As SqlDataReader

        If Cmd IsNot Nothing Then
            dr = Products.GetProduct(Cmd, PackageId, CompanyId)
        Else

            dr = Products.GetProduct(PackageId, CompanyId)
        End If
        dr.Read()
        Markup = dr("Markup")
        Comission = dr("ComissioninPercentage")
        dr.Close()

        Comission_tmp = Comission
        Markup_tmp = Markup
        ' Example: with Price 220, Markup 10 and a commission rate of 5, the markup is 20, the
        ' commission (220 - 20) * 5 / 100 = 10 and the income 30.
        Markup = Utility.RoundTo2((Price * Markup_tmp) / (100 + Markup_tmp))
        Comission = Utility.RoundTo2(((Price - Markup) * Comission_tmp) / 100)

        Bill(0) = Comission_tmp
        Bill(1) = Markup_tmp
        Bill(2) = Price
        Bill(3) = Utility.RoundTo2(Markup + Comission)
        Return Bill
    End Function

    ''' <summary>
    ''' HandleCommissionResellerBillAddon will calculate individual bill for a Addon
    ''' </summary>
    ''' <param name="AddonTypeId">Addon Type Id</param>
    ''' <param name="CompanyId">Company Id</param>
    ''' <param name="CycleId">Cycle Id in which the product will be billed</param>
    ''' <param name="SetupPrice">Setup Price</param>
    ''' <param name="Price">Price</param>
    ''' <param name="Discount">Percentage Discount</param>
    ''' <returns>Returns an array containing commission, markup, price and income</returns>
    Public Shared Function HandleCommissionResellerBillAddon(ByVal AddonTypeId As String, ByVal CompanyId As String, ByVal CycleId As Integer, ByVal SetupPrice As Double, ByVal Price As Double, ByVal Discount As Double, Optional ByVal Cmd As SqlCommand = Nothing) As String()
        ' Same calculation as HandleCommissionResellerBill, with the rates read from the add-on
        ' type.
        Dim Comission As Double = 0
        Dim Markup As Double = 0
        Dim Bill(3) As String
        Dim Comission_tmp As Double = 0
        Dim Markup_tmp As Double = 0
        Dim dr As SqlDataReader

        If Cmd IsNot Nothing Then
            dr = AddOns.GetAddonType(Cmd, AddonTypeId, CompanyId)
        Else

            dr = AddOns.GetAddonType(AddonTypeId, CompanyId)
        End If
        dr.Read()
        Markup = dr("Markup")
        Comission = dr("ComissioninPercentage")
        dr.Close()

        Comission_tmp = Comission
        Markup_tmp = Markup
        Markup = Utility.RoundTo2((Price * Markup_tmp) / (100 + Markup_tmp))
        Comission = Utility.RoundTo2(((Price - Markup) * Comission_tmp) / 100)

        Bill(0) = Comission_tmp
        Bill(1) = Markup_tmp
        Bill(2) = Price
        Bill(3) = Utility.RoundTo2(Markup + Comission)
        Return Bill
    End Function

    ''' <summary>
    ''' HandleCommissionResellerBillTLD will calculate individual bill for a TLD
    ''' </summary>
    ''' <param name="TLDId">TLD Id</param>
    ''' <param name="CompanyId">Company Id</param>
    ''' <param name="CycleId">Cycle Id in which the product will be billed</param>
    ''' <param name="SetupPrice">Setup Price</param>
    ''' <param name="Price">Price</param>
    ''' <param name="Discount">Percentage Discount</param>
    ''' <returns>Returns an array containing commission, markup, price and income</returns>
    Public Shared Function HandleCommissionResellerBillTLD(ByVal TLDId As String, ByVal CompanyId As String, ByVal CycleId As Integer, ByVal SetupPrice As Double, ByVal Price As Double, ByVal Discount As Double, Optional ByVal Cmd As SqlCommand = Nothing) As String()
        ' Same calculation as HandleCommissionResellerBill, with the rates read from the domain
        ' extension row for this company.
        Dim Comission As Double = 0
        Dim Markup As Double = 0
        Dim _TLDName As String
        Dim BillResult(3) As String
        Dim Comission_tmp As Double = 0
        Dim Markup_tmp As Double = 0
        Dim dr As SqlDataReader

        If Cmd IsNot Nothing Then
            dr = Domain.GetTLDByTLDId(Cmd, TLDId, CompanyId)
        Else

            dr = Domain.GetTLDByTLDId(TLDId, CompanyId)
        End If

        dr.Read()
        Markup = dr("Markup")
        Comission = dr("ComissioninPercentage")

        dr.Close()
        Comission_tmp = Comission
        Markup_tmp = Markup
        Markup = Utility.RoundTo2((Price * Markup_tmp) / (100 + Markup_tmp))
        Comission = Utility.RoundTo2(((Price - Markup) * Comission_tmp) / 100)

        BillResult(0) = Comission_tmp
        BillResult(1) = Markup_tmp
        BillResult(2) = Price
        BillResult(3) = Utility.RoundTo2(Markup + Comission)

        Return BillResult
    End Function

    ''' <summary>
    ''' Summary of HandlePackageBilling.
    ''' Set Input and OutPut TextBox values for Package billing
    ''' </summary>
    ''' <param name="CycleId">Cycle ID for which Package is Billed </param>
    ''' <param name="ResellerType">Reseller Type</param>
    ''' <param name="CompanyId">Company ID</param>
    ''' <param name="Setup">Set Value of Setup Price matching Cycle ID</param>
    ''' <param name="Price">Set Value of Price matching Cycle ID</param>
    ''' <param name="Discount">Set Value of Package Discount matching Package Cycle ID</param>
    ''' <param name="HTxBx_CS">To Set the Value of Currency Symbole</param>
    ''' <param name="HTxBx_OPrice">To Set the Value of Price</param>
    ''' <param name="TxBx_SetupPrice">TextBox to Set Setup Price</param>
    ''' <param name="TxBx_Price">TextBox to Set Price</param>
    ''' <param name="TD_Setup">Table Cell to Setup Price </param>
    ''' <param name="TD_Discount">Table Cell to Discount Price</param>
    ''' <param name="TD_Price">Table Cell to Price</param>
    ''' <param name="TD_Total">Table Cell to Total Billing</param>
    ''' <param name="Tr_Discount">Visibility Table Row for Discount Bill, If Discount is Existing</param>
    ''' <param name="Tr_YouGet">Visibility Table Row for Commission ,If Seller is Create Order</param>
    ''' <param name="TD_Income">Table Cell to set Package Comission Income</param>
    ''' <param name="Quantity">Add Value of Quantity in Setup Ptice, Price, and Total Billing Calculation</param>
    Public Shared Sub HandlePackageBilling(ByRef CycleId As String, _
                                             ByVal ResellerType As Boolean, _
                                             ByVal CompanyId As String, _
                                             ByRef Setup As Double, _
                                             ByRef Price As Double, _
                                             ByRef Discount As Double, _
                                             ByRef HTxBx_CS As HtmlControls.HtmlInputHidden, _
                                             ByRef HTxBx_OPrice As HtmlControls.HtmlInputHidden, _
                                             ByRef TxBx_SetupPrice As TextBox, _
                                             ByRef TxBx_Price As TextBox, _
                                             ByRef TD_Setup As HtmlControls.HtmlTableCell, _
                                             ByRef TD_Discount As HtmlControls.HtmlTableCell, _
                                             ByRef TD_Price As HtmlControls.HtmlTableCell, _
                                             ByRef TD_Total As HtmlControls.HtmlTableCell, _
                                             Tr_Discount As HtmlControls.HtmlTableRow, _
                                             Tr_YouGet As HtmlControls.HtmlTableRow, _
                                             ByRef TD_Income As HtmlControls.HtmlTableCell, _
                                             ByVal Quantity As String)

        Dim dr As SqlDataReader
        Dim PackageId As String = "0"
        Dim TempPrice As Double = 0
        ' CycleId is ByRef and is overwritten with the CycleId from the price row, so the caller's
        ' variable changes. Price, Discount and Setup are also ByRef and receive the row's values
        ' rounded to two places.
        dr = Billing.GetPackagePrice(CycleId, CompanyId)
        dr.Read()
        CycleId = dr("CycleId")
        PackageId = dr("PackageId")
        Price = Utility.RoundTo2(dr("Price"))
        Discount = Utility.RoundTo2(dr("PercentageDiscount"))
        Setup = Utility.RoundTo2(dr("SetupPrice"))
        dr.Close()
        TempPrice = Price

        dr = Nothing
        Dim SalesPrice As Double = Price
        Dim ComissionLocal As Double = 0
        Dim MarkupLocal As Double = 0


        ' For non-reseller companies the price comes from the product and its markup. The price
        ' inputs are therefore locked, the discount row is hidden and the income row is shown.
        If Not ResellerType Then

            dr = Products.GetProduct(PackageId, CompanyId)
            dr.Read()
            MarkupLocal = dr("Markup")
            ComissionLocal = dr("ComissioninPercentage")
            dr.Close()

            Utility.GetPrice(Discount, Price, MarkupLocal, ResellerType, SalesPrice, ComissionLocal)
            TempPrice = Price
            TxBx_SetupPrice.Enabled = False
            TxBx_Price.Enabled = False
            Tr_Discount.Visible = False
            Tr_YouGet.Visible = True
            TD_Income.Visible = True

        Else
            Utility.GetPrice(Discount, Price, MarkupLocal, ResellerType, SalesPrice, ComissionLocal)
            Tr_Discount.Visible = True
            Tr_YouGet.Visible = False
            TD_Income.Visible = False
        End If


        ' This check must stay after the branch above, because the non-reseller branch turns the
        ' income row on. Admin logins never see that row.
        If System.Web.HttpContext.Current.Session("EmployeeId") = "-1" Then ''Case for Admin Logins
            Tr_YouGet.Visible = False
        End If

        ' FormatNumber with every argument left out takes its decimal digits and digit grouping
        ' from the current culture. The same price can therefore display differently per server
        ' setting.
        TxBx_Price.Text = HTxBx_CS.Value & " " & FormatNumber(SalesPrice, , , , )
        HTxBx_OPrice.Value = SalesPrice
        TxBx_SetupPrice.Text = HTxBx_CS.Value & " " & FormatNumber(Setup, , , , )
        ' The multiplication converts the string Quantity to Double. An empty or non-numeric
        ' quantity throws InvalidCastException.
        TD_Price.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Price * Quantity), , , , )
        TD_Setup.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Setup * Quantity), , , , )
        TD_Discount.InnerText = FormatNumber(Discount, , , , ) & "%"
        ' Each amount is rounded before the two are added, so the total equals the sum of two
        ' rounded amounts. For example, a quantity of 3 with a sales price of 3.333 and a setup of
        ' 1.005 gives the rounded value of 9.999 plus the rounded value of 3.015.
        TD_Total.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(SalesPrice * Quantity) + Utility.RoundTo2(Setup * Quantity), , , , )
        ' In the reseller branch both amounts go into GetPrice as 0, and this cell is hidden.
        TD_Income.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2((MarkupLocal + ComissionLocal) * Quantity), , , , )


    End Sub

    ''' <summary>
    ''' Summary of HandlePackageBilling.
    ''' Set Input and OutPut TextBox values for Package billing
    ''' </summary>
    ''' <param name="CycleId">Cycle ID for which Package is Billed </param>
    ''' <param name="ResellerType">Reseller Type</param>
    ''' <param name="CompanyId">Company ID</param>
    ''' <param name="Setup">Set Value of Setup Price matching Cycle ID</param>
    ''' <param name="Price">Set Value of Price matching Cycle ID</param>
    ''' <param name="Discount">Set Value of Package Discount matching Package Cycle ID</param>
    ''' <param name="HTxBx_CS">To Set the Value of Currency Symbole</param>
    ''' <param name="HTxBx_OPrice">To Set the Value of Price</param>
    ''' <param name="TxBx_SetupPrice">TextBox to Set Setup Price</param>
    ''' <param name="TxBx_Price">TextBox to Set Price</param>
    ''' <param name="TD_Setup">Html element to Setup Price </param>
    ''' <param name="TD_Discount">Html element to Discount Price</param>
    ''' <param name="TD_Price">Html element to Price</param>
    ''' <param name="TD_Total">Html element to Total Billing</param>
    ''' <param name="Tr_Discount">Visibility Html element for Discount Bill, If Discount is Existing</param>
    ''' <param name="Tr_YouGet">Visibility Html element for Commission ,If Seller is Create Order</param>
    ''' <param name="TD_Income">Html element to set Package Comission Income</param>
    ''' <param name="Quantity">Add Value of Quantity in Setup Ptice, Price, and Total Billing Calculation</param>
    Public Shared Sub HandlePackageBilling(ByRef CycleId As String, _
                                             ByVal ResellerType As Boolean, _
                                             ByVal CompanyId As String, _
                                             ByRef Setup As Double, _
                                             ByRef Price As Double, _
                                             ByRef Discount As Double, _
                                             ByRef HTxBx_CS As HtmlControls.HtmlInputHidden, _
                                             ByRef HTxBx_OPrice As HtmlControls.HtmlInputHidden, _
                                             ByRef TxBx_SetupPrice As TextBox, _
                                             ByRef TxBx_Price As TextBox, _
                                             ByRef TD_Setup As HtmlControls.HtmlGenericControl, _
                                             ByRef TD_Discount As HtmlControls.HtmlGenericControl, _
                                             ByRef TD_Price As HtmlControls.HtmlGenericControl, _
                                             ByRef TD_Total As HtmlControls.HtmlGenericControl, _
                                             Tr_Discount As HtmlControls.HtmlGenericControl, _
                                             Tr_YouGet As HtmlControls.HtmlGenericControl, _
                                             ByRef TD_Income As HtmlControls.HtmlGenericControl, _
                                             ByVal Quantity As String)

        ' Same steps as the overload above, for pages that render these fields as generic HTML
        ' elements rather than table cells. A change to one should be made to both.
        Dim dr As SqlDataReader
        Dim PackageId As String = "0"
        Dim TempPrice As Double = 0
        dr = Billing.GetPackagePrice(CycleId, CompanyId)
        dr.Read()
        CycleId = dr("CycleId")
        PackageId = dr("PackageId")
        Price = Utility.RoundTo2(dr("Price"))
        Discount = Utility.RoundTo2(dr("PercentageDiscount"))
        Setup = Utility.RoundTo2(dr("SetupPrice"))
        dr.Close()
        TempPrice = Price

        dr = Nothing
        Dim SalesPrice As Double = Price
        Dim ComissionLocal As Double = 0
        Dim MarkupLocal As Double = 0


        If Not ResellerType Then

            dr = Products.GetProduct(PackageId, CompanyId)
            dr.Read()
            MarkupLocal = dr("Markup")
            ComissionLocal = dr("ComissioninPercentage")
            dr.Close()

            Utility.GetPrice(Discount, Price, MarkupLocal, ResellerType, SalesPrice, ComissionLocal)
            TempPrice = Price
            TxBx_SetupPrice.Enabled = False
            TxBx_Price.Enabled = False
            Tr_Discount.Visible = False
            Tr_YouGet.Visible = True
            TD_Income.Visible = True

        Else
            Utility.GetPrice(Discount, Price, MarkupLocal, ResellerType, SalesPrice, ComissionLocal)
            Tr_Discount.Visible = True
            Tr_YouGet.Visible = False
            TD_Income.Visible = False
        End If


        If System.Web.HttpContext.Current.Session("EmployeeId") = "-1" Then ''Case for Admin Logins
            Tr_YouGet.Visible = False
        End If

        TxBx_Price.Text = HTxBx_CS.Value & " " & FormatNumber(SalesPrice, , , , )
        HTxBx_OPrice.Value = SalesPrice
        TxBx_SetupPrice.Text = HTxBx_CS.Value & " " & FormatNumber(Setup, , , , )
        TD_Price.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Price * Quantity), , , , )
        TD_Setup.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Setup * Quantity), , , , )
        TD_Discount.InnerText = FormatNumber(Discount, , , , ) & "%"
        TD_Total.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(SalesPrice * Quantity) + Utility.RoundTo2(Setup * Quantity), , , , )
        TD_Income.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2((MarkupLocal + ComissionLocal) * Quantity), , , , )


    End Sub

    ''' <summary>
    ''' Summary of HandleAddOnBilling.
    ''' Setting Input and OutPut TextBox values for AddOn billing.
    ''' </summary>
    ''' <param name="AddOnTypeId">AddOn Type ID for which Addon is Billed </param>
    ''' <param name="ResellerType">Reseller Type</param>
    ''' <param name="CompanyId">Company ID</param>
    ''' <param name="Setup">Set Value of Setup Price matching Cycle ID</param>
    ''' <param name="Price">Set Value of Price matching Cycle ID</param>
    ''' <param name="Discount">Set Value of Package Discount matching Package Cycle ID</param>
    ''' <param name="HTxBx_CS">To Set the Value of Currency Symbole</param>
    ''' <param name="HTxBx_OPrice">To Set the Value of Price</param>
    ''' <param name="TxBx_SetupPrice">TextBox to Set Setup Price</param>
    ''' <param name="TxBx_Paid">TextBox to Set Price</param>
    ''' <param name="TD_Setup">Table Cell to Setup Price </param>
    ''' <param name="TD_Discount">Table Cell to Discount Price</param>
    ''' <param name="TD_Price">Table Cell to Price</param>
    ''' <param name="TD_Total">Table Cell to Total Billing</param>
    ''' <param name="Tr_Discount">Visibility Table Row for Discount Bill, If Discount is Existing</param>
    ''' <param name="Tr_YouGet">Visibility Table Row for Commission ,If Seller is Create Order</param>
    ''' <param name="TD_Income">Table Cell to set Package Comission Income</param>
    Public Shared Sub HandleAddOnBilling(ByRef AddOnTypeId As String, _
                                         ByVal ResellerType As Boolean, _
                                         ByVal CompanyId As String, _
                                         ByRef Setup As Double, _
                                         ByRef Price As Double, _
                                         ByRef Discount As Double, _
                                         ByRef HTxBx_CS As HtmlControls.HtmlInputHidden, _
                                         ByRef HTxBx_OPrice As HtmlControls.HtmlInputHidden, _
                                         ByRef TempOPrice As Double, _
                                         ByVal TxBx_Quantity As String, _
                                         ByRef TxBx_SetupPrice As TextBox, _
                                         ByRef TxBx_Paid As TextBox, _
                                         ByRef TD_Setup As HtmlControls.HtmlTableCell, _
                                         ByRef TD_Discount As HtmlControls.HtmlTableCell, _
                                         ByRef TD_Price As HtmlControls.HtmlTableCell, _
                                         ByRef TD_Total As HtmlControls.HtmlTableCell, _
                                         Tr_Discount As HtmlControls.HtmlTableRow, _
                                         Tr_YouGet As HtmlControls.HtmlTableRow, _
                                         ByRef TD_Income As HtmlControls.HtmlTableCell)

        ' Unlike HandlePackageBilling, Setup, Price and Discount come from the caller rather than
        ' from a price lookup.
        Dim dr As SqlDataReader
        Dim OPrice As Double = 0
        Dim ComissionLocal As Double = 0
        Dim MarkupLocal As Double = 0
        OPrice = Price
        Dim SalesPrice As Double = Price

        ' Only non-reseller companies read the add-on type. Resellers price from the values passed
        ' in, with markup and commission at 0.
        If Not ResellerType Then
            dr = AddOns.GetAddonType(AddOnTypeId, CompanyId)

            dr.Read()
            MarkupLocal = dr("Markup")
            ComissionLocal = dr("ComissioninPercentage")

            Dim IsAddOn As Boolean = dr("PlanAddOn")

            dr.Close()

            Utility.GetPrice(Discount, Price, MarkupLocal, ResellerType, SalesPrice, ComissionLocal)
            OPrice = Price
            TxBx_SetupPrice.Enabled = False
            TxBx_Paid.Enabled = False
            Tr_Discount.Visible = False
            Tr_YouGet.Visible = True
            TD_Income.Visible = True

        Else
            Utility.GetPrice(Discount, Price, MarkupLocal, ResellerType, SalesPrice, ComissionLocal)
            Tr_Discount.Visible = True
            Tr_YouGet.Visible = False
            TD_Income.Visible = False
        End If


        If System.Web.HttpContext.Current.Session("EmployeeId") = "-1" Then ''Case for Admin Logins
            Tr_YouGet.Visible = False
        End If

        TxBx_Paid.Text = HTxBx_CS.Value & " " & FormatNumber(SalesPrice, , , , )
        TxBx_SetupPrice.Text = HTxBx_CS.Value & " " & FormatNumber(Setup, , , , )
        TD_Price.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Price * TxBx_Quantity), , , , )
        TD_Setup.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(Setup * TxBx_Quantity), , , , )
        TD_Discount.InnerText = FormatNumber(Discount, , , , ) & "%"
        TD_Total.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2(SalesPrice * TxBx_Quantity) + Utility.RoundTo2(Setup * TxBx_Quantity), , , , )
        ' This line trims the quantity before converting it. The other lines convert TxBx_Quantity
        ' exactly as passed.
        TD_Income.InnerText = HTxBx_CS.Value & " " & FormatNumber(Utility.RoundTo2((MarkupLocal + ComissionLocal) * TxBx_Quantity.Trim()), , , , )

    End Sub

End Class
