Imports System.Globalization

Namespace RendaVik.TalriRel.Utility

    Partial Public Module Utility

#Region "Amounts"
        ''' <summary>
        ''' Currencies without minor units: Stripe takes their amounts as they are.
        ''' </summary>
        Private ReadOnly ZeroDecimalCurrencies As String() = {"BIF", "CLP", "DJF", "GNF", "JPY", "KMF", "KRW", "MGA", "PYG", "RWF", "UGX", "VND", "VUV", "XAF", "XOF", "XPF"}
        ''' <summary>
        ''' Currencies with three decimals (thousandths).
        ''' </summary>
        Private ReadOnly ThreeDecimalCurrencies As String() = {"BHD", "JOD", "KWD", "OMR", "TND"}
        ''' <summary>
        ''' Amounts from here up do not fit a Decimal and are rounded as doubles.
        ''' </summary>
        Private Const MaxDecimalAmount As Double = 7.9E+27

        ''' <summary>
        ''' Money rounding: two decimals, halves away from zero (2.345 gives 2.35). The value is
        ''' rounded as the decimal it is written as, so 1.005 (stored as 1.00499...) gives 1.01.
        ''' </summary>
        Public Function RoundTo2(ByVal value As Double) As Double
            If Double.IsNaN(value) OrElse Double.IsInfinity(value) OrElse Math.Abs(value) >= MaxDecimalAmount Then Return Math.Round(value, 2, MidpointRounding.AwayFromZero)
            Return CDbl(Math.Round(CDec(value), 2, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>
        ''' An amount in the currency's smallest unit, as card gateways take it: 12.34 USD is 1234,
        ''' 500 JPY is 500, 1.234 KWD is 1230 (thousandths, rounded to tens as Stripe requires).
        ''' </summary>
        Public Function GetAmountInCents(ByVal amount As Double, ByVal currencyCode As String) As Double
            Dim code As String = If(currencyCode, String.Empty).Trim().ToUpperInvariant()
            Dim value As Decimal = CDec(amount)
            If ZeroDecimalCurrencies.Contains(code) Then Return CDbl(Math.Round(value, MidpointRounding.AwayFromZero))
            If ThreeDecimalCurrencies.Contains(code) Then Return CDbl(Math.Round(value * 100D, MidpointRounding.AwayFromZero) * 10D)
            Return CDbl(Math.Round(value * 100D, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>
        ''' A date as SQL Server reads it in any language setting: "2026-01-31 14:05:09".
        ''' </summary>
        Public Function GetDateTimeValueForSP(ByVal value As Date) As String
            Return value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function
#End Region

#Region "Prices"
        ''' <summary>
        ''' The price a customer pays and what the seller earns on it. SalesPrice becomes Price less
        ''' Discount percent. For a company that is not a reseller, Markup and Commission arrive as
        ''' percentages and leave as amounts: the markup is the share of the sales price it is
        ''' included in (110 with 10% markup holds 10), the commission a percentage of the rest
        ''' ((110 - 10) at 5% is 5). A reseller earns neither, so both are 0.
        ''' </summary>
        Public Sub GetPrice(ByVal Discount As Double, ByVal Price As Double, ByRef Markup As Double, ByVal ResellerType As Boolean, ByRef SalesPrice As Double, ByRef Commission As Double)
            SalesPrice = RoundTo2(Price - Price * Discount / 100)
            SplitIncome(SalesPrice, ResellerType, Markup, Commission)
        End Sub

        ''' <summary>
        ''' GetPrice for a domain name. SalesPrice comes in as the price so far (callers may have
        ''' taken the discount off already and then pass Discount 0) and loses Discount percent; a
        ''' transfer (OrderType "1") adds the Transfer price. Markup and Commission are worked out
        ''' from the result as in GetPrice. Price, the list price, is shown by the callers as it is.
        ''' </summary>
        Public Sub GetPriceTLD(ByVal OrderType As String, ByVal Discount As Double, ByVal Price As Double, ByRef Markup As Double, ByVal ResellerType As Boolean, ByRef SalesPrice As Double, ByRef Commission As Double, ByVal Transfer As Double)
            SalesPrice = RoundTo2(SalesPrice - SalesPrice * Discount / 100)
            If OrderType = "1" Then SalesPrice = RoundTo2(SalesPrice + Transfer)
            SplitIncome(SalesPrice, ResellerType, Markup, Commission)
        End Sub

        ''' <summary>
        ''' Turns markup and commission percentages into the amounts earned on salesPrice.
        ''' </summary>
        Private Sub SplitIncome(ByVal salesPrice As Double, ByVal resellerType As Boolean, ByRef markup As Double, ByRef commission As Double)
            If resellerType Then
                markup = 0
                commission = 0
            Else
                Dim markupRate As Double = markup
                markup = RoundTo2(salesPrice * markupRate / (100 + markupRate))
                commission = RoundTo2((salesPrice - markup) * commission / 100)
            End If
        End Sub
#End Region

#Region "Billing cycles"
        ''' <summary>
        ''' The billing cycle of prorated and one-off charges: it has no length and is never
        ''' prorated.
        ''' </summary>
        Private Const OneTimeCycleId As Integer = 18

        ''' <summary>
        ''' The first invoice of a subscription ordered between two billing days. It covers the days
        ''' from the order date to the next DayToBill (the day of the month the company bills on) at
        ''' the cycle's daily price, plus the next full cycle when addNextCycle is set, plus the
        ''' setup price. An order placed on the billing day, one with no billing day (0), or a
        ''' one-time charge is billed for a whole cycle instead. The result, as text in the current
        ''' culture (callers compute with it):
        ''' 0 start date, 1 end date, 2 days billed, 3 recurring amount (without setup),
        ''' 4 total (recurring + setup), 5 price of a full cycle after discount.
        ''' </summary>
        Public Function ProratedBill(ByVal CycleId As Integer, ByVal SetupPrice As Double, ByVal Price As Double, ByVal Discount As Double, ByVal DayToBill As Integer, ByVal OrderDate As Date, ByVal addNextCycle As Boolean) As String()
            Dim cyclePrice As Double = RoundTo2(Price - Price * Discount / 100)
            Dim fromDate As Date = OrderDate.Date
            Dim toDate As Date
            Dim recurring As Double
            Dim nextBillingDay As Date = If(DayToBill > 0, NextBillingDate(fromDate, DayToBill), fromDate)
            If CycleId = OneTimeCycleId OrElse DayToBill <= 0 OrElse nextBillingDay = fromDate Then
                toDate = CycleEnd(CycleId, fromDate)
                recurring = cyclePrice
            Else
                recurring = RoundTo2(nextBillingDay.Subtract(fromDate).Days * GetPricePerDay(CycleId, cyclePrice, fromDate))
                toDate = nextBillingDay
                If addNextCycle Then
                    recurring = RoundTo2(recurring + cyclePrice)
                    toDate = CycleEnd(CycleId, nextBillingDay)
                End If
            End If
            Return New String() {CStr(fromDate), CStr(toDate), CStr(toDate.Subtract(fromDate).Days), CStr(recurring), CStr(RoundTo2(recurring + SetupPrice)), CStr(cyclePrice)}
        End Function

        ''' <summary>
        ''' The daily price of an amount billed per cycle, over the cycle that starts on baseDate
        ''' (a monthly 31.00 from 1 January is 1.00 a day, from 1 February 31/28). Not rounded:
        ''' callers round after multiplying by the days. A one-time charge has no daily price.
        ''' </summary>
        Public Function GetPricePerDay(ByVal CycleId As Integer, ByVal amount As Double, ByVal baseDate As Date) As Double
            If CycleId = OneTimeCycleId Then Throw New ArgumentException("A one-time charge has no daily price.", NameOf(CycleId))
            Dim start As Date = baseDate.Date
            Return amount / CycleEnd(CycleId, start).Subtract(start).Days
        End Function

        ''' <summary>
        ''' The end of the cycle that starts on start. The billing cycle ids (the CycleId column of
        ''' the billing-cycle table): 1 daily, 2 weekly, 3 every two weeks, 4 monthly, 5 every two
        ''' months, 6 quarterly, 7 half-yearly, 8 yearly, 9 every two years, 10 every three years,
        ''' 18 one-time (ends where it starts).
        ''' </summary>
        Private Function CycleEnd(ByVal cycleId As Integer, ByVal start As Date) As Date
            Select Case cycleId
                Case 1 : Return start.AddDays(1)
                Case 2 : Return start.AddDays(7)
                Case 3 : Return start.AddDays(14)
                Case 4 : Return start.AddMonths(1)
                Case 5 : Return start.AddMonths(2)
                Case 6 : Return start.AddMonths(3)
                Case 7 : Return start.AddMonths(6)
                Case 8 : Return start.AddYears(1)
                Case 9 : Return start.AddYears(2)
                Case 10 : Return start.AddYears(3)
                Case OneTimeCycleId : Return start
                Case Else
                    Throw New ArgumentOutOfRangeException(NameOf(cycleId), cycleId, "Unknown billing cycle.")
            End Select
        End Function

        ''' <summary>
        ''' The first billing day on or after fromDate: dayToBill in that month or the next, moved
        ''' to the month's last day when the month is shorter (billing day 31 falls on 30 April).
        ''' </summary>
        Private Function NextBillingDate(ByVal fromDate As Date, ByVal dayToBill As Integer) As Date
            Dim candidate As Date = BillingDayIn(fromDate.Year, fromDate.Month, dayToBill)
            If candidate < fromDate Then
                Dim nextMonth As Date = fromDate.AddMonths(1)
                candidate = BillingDayIn(nextMonth.Year, nextMonth.Month, dayToBill)
            End If
            Return candidate
        End Function

        Private Function BillingDayIn(ByVal year As Integer, ByVal month As Integer, ByVal dayToBill As Integer) As Date
            Return New Date(year, month, Math.Min(dayToBill, Date.DaysInMonth(year, month)))
        End Function
#End Region

    End Module

End Namespace
