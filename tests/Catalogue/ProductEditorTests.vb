Imports System.IO
Imports System.Web.UI.WebControls
Imports Xunit

''' <summary>
''' The product editors' pickers (ProductHelper, Helper) filled from the shipped catalogue, and a
''' CSV file imported and written back.
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ProductEditorTests
    Implements IClassFixture(Of PanelFixture)

    ''' <summary>
    ''' Shared panel fixture for the collection; only the reseller-picker test writes through it,
    ''' and it deletes its rows afterwards so later tests see the catalogue as shipped.
    ''' </summary>
    Private ReadOnly _panel As PanelFixture

    Public Sub New(panel As PanelFixture)
        _panel = panel
    End Sub

    ''' <summary>
    ''' Builds a payment-group picker whose items carry each given value as both text and value. The
    ''' tests pass it where the selected payment groups are read, so Picker("1") stands for group 1
    ''' being selected.
    ''' </summary>
    Private Shared Function Picker(ParamArray selectedValues As String()) As SelectableUserControl
        Dim groups As New SelectableUserControl()
        groups.FillSelectable(selectedValues.Select(Function(v) New ListItem(v, v)).ToList(), "", False, True)
        Return groups
    End Function

    <Fact>
    Public Sub UpgradeAndDowngradePickersOfferPlansOfTheSameKindPricedInTheSelectedGroups()
        Dim up As New SelectableUserControl(), down As New SelectableUserControl()
        ' Fills both pickers for plan 1 against group 1, then preselects from the database. The
        ' assertions show Web Pro as the one upgrade and no downgrade.
        ProductHelper.FillProductUpgradeDowngrade("1", "1", "1", "0", Picker("1"), up, down)
        ProductHelper.SetUpgradeDowngradeFromDatabase(up, down, "1", "1")
        Assert.Equal({"Web Pro"}, up.GetSelectedListItems().Cast(Of ListItem)().Select(Function(i) i.Text).ToArray())
        Assert.Equal(0, down.SelectedCount)

        ' Web Pro has no price in the Euro group (2): with only that group selected nothing is offered.
        ProductHelper.FillProductUpgradeDowngrade("1", "1", "1", "0", Picker("2"), up, down)
        ProductHelper.SetUpgradeDowngradeFromDatabase(up, down, "1", "1")
        Assert.Equal(0, up.SelectedCount)

        ' Reseller plans and end-customer plans are offered apart.
        Dim resellerUp As New SelectableUserControl(), customerUp As New SelectableUserControl()
        ' The two calls differ only in the fourth argument, 1 against 0, and so list reseller
        ' plans and end-customer plans apart.
        ProductHelper.FillProductUpgradeDowngrade("16", "0", "1", "1", Picker("1"), resellerUp, New SelectableUserControl())
        ProductHelper.FillProductUpgradeDowngrade("16", "0", "1", "0", Picker("1"), customerUp, New SelectableUserControl())
        ' Selecting a value the picker does not hold selects nothing for it. Selecting 3 and 4 in
        ' each picker therefore shows which plan each call listed: 4 for resellers, 3 for end
        ' customers.
        resellerUp.SetSelectedItemsByValue({"3", "4"}.ToList(), True)
        customerUp.SetSelectedItemsByValue({"3", "4"}.ToList(), True)
        Assert.Equal({"4"}, resellerUp.GetSelectedListItemValues())
        Assert.Equal({"3"}, customerUp.GetSelectedListItemValues())
    End Sub

    <Fact>
    Public Sub AddOnCyclesAndGroupsPickersPreselectWhatThePlanHas()
        Dim addOns As New SelectableUserControl(), cycles As New SelectableUserControl(), groups As New SelectableUserControl()
        ' Lists plan 1's add-ons, then preselects those the plan has in the database; only the
        ' storage add-on ends up selected.
        ProductHelper.FillAddons("1", "1", addOns)
        ProductHelper.SetAddonFromDatabase(addOns, "1", "1")
        ' The PHP add-on changes the plan's advanced options, so it is no plain add-on of a web plan.
        Assert.Equal("Extra storage 10 GB", addOns.GetSelectedListItemTextCommaSeparated())

        ' All payment cycles and plan 1's groups are listed first, so that the next call can
        ' preselect plan 1's own cycles and groups among them.
        ProductHelper.FillPaymentCyclses(cycles)
        ProductHelper.FillPaymentGroups("1", groups)
        ProductHelper.SetSelectedPaymentGroupsAndCycles(cycles, groups, "1")
        ' Cycles are checked by their text and groups by their value, since the picker offers
        ' both.
        Assert.Equal("Monthly,Yearly", cycles.GetSelectedListItemTextCommaSeparated())
        Assert.Equal({"1", "2"}, groups.GetSelectedListItemValues())

        ' A TLD with a two-year minimum is sold for two and three years; a term that is no number fills nothing.
        Dim tldCycles As New SelectableUserControl()
        ' With a minimum term of "2", the cycle with value 8 is not filled while 9 and 10 are, as
        ' the selection probe below shows.
        ProductHelper.FillPaymentCyclesOfTLD(tldCycles, "2")
        tldCycles.SetSelectedItemsByValue({"8", "9", "10"}.ToList(), True)
        Assert.Equal({"9", "10"}, tldCycles.GetSelectedListItemValues())
        ' The selection from the call before still reads 9 and 10 afterwards, so the picker is
        ' left as it was rather than cleared.
        ProductHelper.FillPaymentCyclesOfTLD(tldCycles, "two")
        Assert.Equal({"9", "10"}, tldCycles.GetSelectedListItemValues())
    End Sub

    <Fact>
    Public Sub ResellerPickerListsTheCommissionResellersOfTheStaffMembersCompany()
        ' Company 61 gets ResellerType 0 and company 62 gets ResellerType 1. Only 61's customer
        ' appears in the picker below, so only type 0 resellers are listed.
        _panel.Execute("SET IDENTITY_INSERT HB_tblCompanies ON; INSERT INTO HB_tblCompanies (CompanyId, ParentCompanyId, CName, ResellerType) VALUES (61, 1, N'Reseller 61', 0), (62, 1, N'Reseller 62', 1); SET IDENTITY_INSERT HB_tblCompanies OFF")
        ' Customers of company 1 owned by companies 61 and 62 become the picker's entries, shown
        ' as "FirstName LastName [CompanyName]".
        _panel.Execute("INSERT INTO HB_tblCustomers (CompanyId, OwnerId, FirstName, LastName, CompanyName) VALUES (1, 61, N'Rita', N'Reseller', N'Rita Ltd'), (1, 62, N'Pat', N'Product', N'Pat Ltd')")
        Try
            Dim request As New PanelRequest()
            ' A staff session: employee 1 of company 1.
            request.Session("CompanyId") = "1"
            request.Session("EmployeeId") = "1"
            Dim resellers As New SelectableUserControl()
            ProductHelper.FillResellers(resellers)
            resellers.SetSelectedItemsByValue({"61", "62"}.ToList(), True)
            Assert.Equal("Rita Reseller [Rita Ltd]", resellers.GetSelectedListItemTextCommaSeparated())

            ' A customer has no staff role, so no reseller list.
            request.Session.Clear()
            ' After the refill with this session, nothing stays selected, so the values 61 and 62
            ' chosen before no longer count.
            request.Session("EmployeeId") = "-1"
            ProductHelper.FillResellers(resellers)
            Assert.Equal(0, resellers.SelectedCount)
        Finally
            ' Runs even when an assertion fails. The database is shared by the collection, and
            ' CatalogueFixture inserts company 61 with a fixed id, which would clash with a
            ' leftover row.
            _panel.Execute("DELETE FROM HB_tblCustomers WHERE OwnerId IN (61, 62); DELETE FROM HB_tblCompanies WHERE CompanyId IN (61, 62)")
        End Try
    End Sub

    <Fact>
    Public Sub CsvFileImportedAndWrittenBack()
        ' A folder unique to this run, so that files of other runs cannot mix in.
        Dim folder = Path.Combine(Path.GetTempPath(), "talrirel-csv-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Try
            Dim source = Path.Combine(folder, "prices.csv")
            ' Two hard fields: one quoted because it holds a comma, and one whose doubled quotes
            ' must come back as single quotes.
            File.WriteAllText(source, "Offer,Price" & vbCrLf & """Basic, monthly"",6" & vbCrLf & """Say """"hi"""""",7" & vbCrLf)
            Dim table = Helper.GetDataTableFromCSVFile(source)
            Assert.Equal({"Basic, monthly", "Say ""hi"""}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Offer"))).ToArray())

            Dim copy = Path.Combine(folder, "copy.csv")
            ' Written with a header row and then read back by the other parser, so the two CSV
            ' routines are checked against each other.
            Helper.WriteDataTableToCSV(table, copy, True)
            Dim again = Helper.csvToDataTable(copy, True)
            Assert.Equal({"Offer", "Price"}, again.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
            ' TrimEnd makes the comparison ignore trailing white space in the read-back values.
            Assert.Equal({"Basic, monthly", "6"}, again.Rows(0).ItemArray.Select(Function(v) CStr(v).TrimEnd()).ToArray())
            Assert.Equal("Say ""hi""", again.Rows(1)("Offer"))

            ' A bad line: an opening quote never closed swallows the rest of the file into one field.
            File.WriteAllText(source, "Offer,Price" & vbCrLf & """Basic,6" & vbCrLf & "Pro,12" & vbCrLf)
            ' The unclosed quote leaves one row, whose Offer field holds everything after the
            ' quote, line breaks included.
            Dim bad = Helper.GetDataTableFromCSVFile(source)
            Assert.Equal(1, bad.Rows.Count)
            Assert.Equal("Basic,6" & vbCrLf & "Pro,12" & vbCrLf, bad.Rows(0)("Offer"))
        Finally
            ' The recursive delete removes both CSV files together with the folder.
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
