' Fills SelectableUserControl lists with packages, add-ons, billing cycles, payment groups and
' resellers, and preselects items from stored package settings. Each Fill method reads rows
' through the DBCore helpers (Products, AddOns, SystemSettings, ResellerHosting) and turns each
' kept row into a ListItem, with a name or localized text as Text and an id as Value. It then
' either returns the list or passes it to the control's FillSelectable. The Set methods act only
' when a control has nothing selected yet (SelectedCount = 0), so an existing selection is never
' overwritten. They read ids from a SqlDataReader and pass them to SetSelectedItemsByValue. Most
' methods catch and discard exceptions, so a failed query leaves a control unfilled or its
' selection unchanged instead of raising an error to the page.
Imports System.Collections.Generic
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions

Public Class ProductHelper
    ''' <summary>
    ''' Builds one candidate list for both the upgrade and the downgrade control. It loads every
    ''' package of the given type for the company and skips the product being edited. It keeps only
    ''' packages whose reseller flag matches and that belong to at least one payment group selected
    ''' in UsercontrolPaymentGroup. For type 19, IsSingleVM must also equal the package's IsSingleVM
    ''' column.
    ''' </summary>
    Shared Sub FillProductUpgradeDowngrade(ByVal ProductTypeID As String, ByVal PROID As String, ByVal CompanyID As String, ByVal IsResellerProduct As String, ByVal UsercontrolPaymentGroup As SelectableUserControl, ByVal UserControlUpgrade As SelectableUserControl, ByVal UserControlDowngrade As SelectableUserControl, Optional ByVal IsSingleVM As Boolean = False)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim IsReseller As Boolean = False
        Dim ProductsList As New List(Of ListItem)


        ' Any value other than Nothing, "", "0", "false" or "no" counts as a reseller product; for
        ' example "1" or "yes" gives True and "0" gives False.
        If IsResellerProduct IsNot Nothing AndAlso IsResellerProduct <> "" AndAlso IsResellerProduct <> "0" AndAlso IsResellerProduct <> "false" AndAlso IsResellerProduct <> "no" Then
            IsReseller = True
        End If

        Try


            ' If no payment group is selected, the inner loop below never runs, so no package is
            ' added and both controls get an empty list.
            Dim PGs As ListItemCollection = UsercontrolPaymentGroup.GetSelectedListItems()
            ProductData = New DataSet
            ' The DataSet is passed in and returned with a table named "Package"; only Tables(0)
            ' is read below.
            ProductData = Products.GetPackagesByPackageTypeId(ProductTypeID, CompanyID, "-1", "-1", ProductData, "Package")

            For Each Row As DataRow In ProductData.Tables(0).Rows
                ' Compares the Boolean with the column value by implicit conversion; a value that
                ' cannot convert ends the whole method through the outer Catch, so neither control
                ' is filled.
                If IsReseller = Row.Item("ResellerPackage") Then
                    ' Excludes the package being edited, so a product is never offered as its own
                    ' upgrade or downgrade.
                    If PROID <> Row.Item("PackageId") Then

                        For Each Pg As ListItem In PGs
                            Try
                                ' Only the exception matters here. If the call throws, the Catch
                                ' below moves on to the next selected payment group. If it returns
                                ' normally, the package counts as belonging to this group and is
                                ' considered for adding.
                                Products.CheckPackagePGID(Pg.Value, Row.Item("PackageId"))
                                ' ProductTypeID is a string compared with a number, so "19"
                                ' matches. For this type, a package is kept only when its
                                ' IsSingleVM column agrees with the IsSingleVM argument.
                                If ProductTypeID = 19 Then
                                    If IsSingleVM And Row.Item("IsSingleVM") Then
                                        ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                    ElseIf Not IsSingleVM And Row.Item("IsSingleVM") = False Then
                                        ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                    End If
                                Else
                                    ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                End If

                                ' Stops after the first payment group that passes, so a package
                                ' linked to several selected groups is added once. For type 19
                                ' this also runs when the VM flag did not match, and the package
                                ' is then not added at all.
                                Exit For
                            Catch ex As Exception
                            End Try

                        Next
                    End If
                End If
            Next
            ' The same list object goes to both controls; which entries end up selected is set
            ' separately, e.g. by SetUpgradeDowngradeFromDatabase.
            UserControlUpgrade.FillSelectable(ProductsList, "", True, False)
            UserControlDowngrade.FillSelectable(ProductsList, "", True, False)
            ProductData = Nothing
            ret = True
            ProductData = Nothing
        Catch ex As Exception
            ret = False
        Finally

        End Try

        If Not ret Then
        End If
    End Sub
    ''' <summary>
    ''' Works like the first overload without the single-VM rule, but adds type-specific filters.
    ''' Type 3 needs payment-group membership and the same ADDomainId. Type 24 needs the same
    ''' CountryID, PartnerProfileID and ADDomainId. Every other type uses the payment-group check
    ''' alone.
    ''' </summary>
    Shared Sub FillProductUpgradeDowngrade(ByVal ProductTypeID As String, ByVal PROID As String, ByVal CompanyID As String, ByVal CountryId As String, ByVal ProviderId As String, ByVal ADDomainId As String, ByVal IsResellerProduct As String, ByVal UsercontrolPaymentGroup As SelectableUserControl, ByVal UserControlUpgrade As SelectableUserControl, ByVal UserControlDowngrade As SelectableUserControl)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim IsReseller As Boolean = False
        Dim ProductsList As New List(Of ListItem)


        If IsResellerProduct IsNot Nothing AndAlso IsResellerProduct <> "" AndAlso IsResellerProduct <> "0" AndAlso IsResellerProduct <> "false" AndAlso IsResellerProduct <> "no" Then
            IsReseller = True
        End If

        Try


            ' The loop over these groups also drives type 24, so even there at least one payment
            ' group must be selected before any package can be added.
            Dim PGs As ListItemCollection = UsercontrolPaymentGroup.GetSelectedListItems()
            ProductData = New DataSet
            ProductData = Products.GetPackagesByPackageTypeId(ProductTypeID, CompanyID, "-1", "-1", ProductData, "Package")

            For Each Row As DataRow In ProductData.Tables(0).Rows
                If IsReseller = Row.Item("ResellerPackage") Then
                    If PROID <> Row.Item("PackageId") Then

                        For Each Pg As ListItem In PGs
                            Try

                                ' For type 3, a package with the right domain but outside every
                                ' selected group is skipped, because CheckPackagePGID throws
                                ' before the domain test runs.
                                If ProductTypeID = 3 Then
                                    Products.CheckPackagePGID(Pg.Value, Row.Item("PackageId"))
                                    If ADDomainId = Row.Item("ADDomainId") Then
                                        ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                    End If
                                ElseIf ProductTypeID = 24 Then
                                    ' Type 24 makes no payment-group check. It is decided on the
                                    ' first selected group and then leaves the loop through Exit
                                    ' For.
                                    If CountryId = Row.Item("CountryID") AndAlso ProviderId = Row.Item("PartnerProfileID") AndAlso ADDomainId = Row.Item("ADDomainId") Then
                                        ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                    End If
                                Else
                                    Products.CheckPackagePGID(Pg.Value, Row.Item("PackageId"))
                                    ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))

                                End If
                                ' A package is added at most once per row, whatever number of
                                ' groups are selected; after a throw this line is skipped and the
                                ' next group is tried.
                                Exit For
                            Catch ex As Exception
                            End Try

                        Next

                    End If
                End If
            Next
            UserControlUpgrade.FillSelectable(ProductsList, "", True, False)
            UserControlDowngrade.FillSelectable(ProductsList, "", True, False)

            ProductData = Nothing
            ret = True
            ProductData = Nothing
        Catch ex As Exception
            ret = False
        Finally

        End Try

        If Not ret Then
        End If
    End Sub
    ''' <summary>
    ''' Same filters as the previous overload, but against a single payment group id (PGID) rather
    ''' than a control's selection. Each row is tested once, with no inner loop over groups.
    ''' </summary>
    Shared Sub FillProductUpgradeDowngrade(ByVal ProductTypeID As String, ByVal PROID As String, ByVal CompanyID As String, ByVal CountryId As String, ByVal ProviderId As String, ByVal ADDomainId As String, ByVal IsResellerProduct As String, ByVal PGID As String, ByVal UserControlUpgrade As SelectableUserControl, ByVal UserControlDowngrade As SelectableUserControl)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim IsReseller As Boolean = False
        Dim ProductsList As New List(Of ListItem)

        If IsResellerProduct IsNot Nothing AndAlso IsResellerProduct <> "" AndAlso IsResellerProduct <> "0" AndAlso IsResellerProduct <> "false" AndAlso IsResellerProduct <> "no" Then
            IsReseller = True
        End If

        Try

            ProductData = New DataSet
            ProductData = Products.GetPackagesByPackageTypeId(ProductTypeID, CompanyID, "-1", "-1", ProductData, "Package")

            For Each Row As DataRow In ProductData.Tables(0).Rows
                If IsReseller = Row.Item("ResellerPackage") Then
                    If PROID <> Row.Item("PackageId") Then

                        ' This try is per row, so a failed group check or a bad column value drops
                        ' only that package and the loop continues.
                        Try


                            ' Type 3 is checked for group membership first; a throw from
                            ' CheckPackagePGID skips the domain comparison for that row.
                            If ProductTypeID = 3 Then
                                Products.CheckPackagePGID(PGID, Row.Item("PackageId"))
                                If ADDomainId = Row.Item("ADDomainId") Then
                                    ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                End If
                            ElseIf ProductTypeID = 24 Then
                                ' As in the other overload, type 24 ignores PGID and matches only
                                ' on country, provider and AD domain.
                                If CountryId = Row.Item("CountryID") AndAlso ProviderId = Row.Item("PartnerProfileID") AndAlso ADDomainId = Row.Item("ADDomainId") Then
                                    ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))
                                End If
                            Else
                                Products.CheckPackagePGID(PGID, Row.Item("PackageId"))
                                ProductsList.Add(New ListItem(Row.Item("PackageName"), Row.Item("PackageId")))

                            End If
                        Catch ex As Exception
                        End Try


                    End If
                End If
            Next
            UserControlUpgrade.FillSelectable(ProductsList, "", True, False)
            UserControlDowngrade.FillSelectable(ProductsList, "", True, False)

            ProductData = Nothing
            ret = True
            ProductData = Nothing
        Catch ex As Exception
            ret = False
        Finally

        End Try

        If Not ret Then
        End If
    End Sub
    ''' <summary>
    ''' Returns add-on groups for the company and product type as name/id pairs. If the query or a
    ''' row fails, the items collected before the failure are returned, possibly none.
    ''' </summary>
    Shared Function FillAddons(ByVal ProductTypeID As String, ByVal CompanyID As String) As List(Of ListItem)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim AddonList As New List(Of ListItem)
        ProductData = New DataSet
        Try
            ProductData = AddOns.GetAddonTypes(CompanyID, ProductTypeID, ProductData, "Addon")
            For Each Row As DataRow In ProductData.Tables(0).Rows

                AddonList.Add(New ListItem(Row.Item("AddOnGroupName"), Row.Item("AddOnTypeId")))


            Next
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try

        Return AddonList
    End Function
    ''' <summary>
    ''' Fills the control with add-on groups. For product type "1", it keeps only rows whose
    ''' ProductAdvancedOptions is empty or Nothing. For other types, it keeps every row.
    ''' </summary>
    Shared Sub FillAddons(ByVal ProductTypeID As String, ByVal CompanyID As String, ByVal Usercontrol As SelectableUserControl)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim AddonList As New List(Of ListItem)
        ProductData = New DataSet
        Try
            ProductData = AddOns.GetAddonTypes(CompanyID, ProductTypeID, ProductData, "Addon")
            For Each Row As DataRow In ProductData.Tables(0).Rows
                ' Plain string comparison, so a type passed as " 1" or "01" takes the Else branch
                ' and no rows are filtered.
                If ProductTypeID = "1" Then
                    Dim ProductAdvancedOptions As String = Row.Item("ProductAdvancedOptions")
                    If String.IsNullOrEmpty(ProductAdvancedOptions) Then
                        AddonList.Add(New ListItem(Row.Item("AddOnGroupName"), Row.Item("AddOnTypeId")))
                    End If
                Else
                    AddonList.Add(New ListItem(Row.Item("AddOnGroupName"), Row.Item("AddOnTypeId")))
                End If
            Next

            ' Runs only after every row was read; an exception earlier leaves the control without
            ' these items.
            Usercontrol.FillSelectable(AddonList, "", True, False)
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' The ProductTypeID argument is not used. The query always uses type "18" and adds the
    ''' selectedGroup filter, then fills the control with the resulting add-on groups.
    ''' </summary>
    Shared Sub FillAddonsLync(ByVal ProductTypeID As String, ByVal selectedGroup As String, ByVal CompanyID As String, ByVal Usercontrol As SelectableUserControl)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim AddonList As New List(Of ListItem)
        ProductData = New DataSet
        Try
            ProductData = AddOns.GetAddonTypes_Lync(CompanyID, "18", selectedGroup, ProductData, "Addon")
            For Each Row As DataRow In ProductData.Tables(0).Rows

                AddonList.Add(New ListItem(Row.Item("AddOnGroupName"), Row.Item("AddOnTypeId")))


            Next

            Usercontrol.FillSelectable(AddonList, "", True, False)
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Returns every billing cycle. Its text is the resource string whose key is the row's
    ''' Trans_Id, and its value is the CycleId.
    ''' </summary>
    Shared Function FillPaymentCyclses() As List(Of ListItem)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim PaymentCyclesList As New List(Of ListItem)
        ProductData = New DataSet
        Try
            ProductData = SystemSettings.GetBillingCycles(ProductData, "BillingCycle")
            For Each Row As DataRow In ProductData.Tables(0).Rows
                ' The text comes from Resources.Content in the current UI culture, so the same
                ' cycle shows different text per language while its value stays CycleId.
                PaymentCyclesList.Add(New ListItem(Resources.Content.ResourceManager.GetString(Row.Item("Trans_Id")), Row.Item("CycleId")))
            Next
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try

        Return PaymentCyclesList
    End Function
    ''' <summary>
    ''' Fills the control with billing cycles from a data reader. Product type "8" is filtered by
    ''' SSLProvider; every other type gets all cycles.
    ''' </summary>
    Shared Sub FillPaymentCyclsesOfHostingProducts(ByVal Usercontrol As SelectableUserControl, ByVal ProductTypes As String, ByVal SSLProvider As String)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim PaymentCyclesList As New List(Of ListItem)
        Try
            Dim reader = SystemSettings.GetBillingCycles()
            ' Each row yields one ListItem; its Value is the CycleId text, which the type "8"
            ' filters below test as a string.
            While (reader.Read())
                Dim key As String = reader("Trans_Id")
                Dim listItem As New ListItem()
                listItem.Text = Resources.Content.ResourceManager.GetString(key)
                listItem.Value = reader("CycleId")
                If ProductTypes = "8" Then
                    ' With SSLProvider "1", a cycle is kept when its value equals "8" or contains
                    ' "9" or "10" as a substring. So "8", "9" and "10" pass, "19" also passes
                    ' through "9", and "1" does not.
                    If (listItem.Value.ToLower.Contains("9") Or listItem.Value.ToLower.Equals("8") Or listItem.Value.ToLower.Contains("10")) AndAlso SSLProvider = "1" Then
                        PaymentCyclesList.Add(listItem)
                    ElseIf listItem.Text.ToLower.Contains("year") And SSLProvider <> "1" Then
                        PaymentCyclesList.Add(listItem)
                    End If
                Else
                    PaymentCyclesList.Add(listItem)
                End If

            End While
            ' Closed before filling the control, so the reader is released even though the list is
            ' used afterwards.
            reader.Close()
            reader = Nothing
            Usercontrol.FillSelectable(PaymentCyclesList, "", True, False)
        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Fills the control with every billing cycle, using the same text and value rule as
    ''' FillPaymentCyclses.
    ''' </summary>
    Shared Sub FillPaymentCyclses(ByVal Usercontrol As SelectableUserControl)

        Dim PaymentCyclesList As New List(Of ListItem)
        Dim ProductData As New DataSet
        Try

            ProductData = SystemSettings.GetBillingCycles(ProductData, "BillingCycle")
            For Each Row As DataRow In ProductData.Tables(0).Rows
                PaymentCyclesList.Add(New ListItem(Resources.Content.ResourceManager.GetString(Row.Item("Trans_Id")), Row.Item("CycleId")))
            Next
            Usercontrol.FillSelectable(PaymentCyclesList, "", True, False)
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Ids is a comma-separated list of cycle ids. A cycle is kept only when its CycleId, as text,
    ''' appears in that list; for example "1,3" keeps cycles 1 and 3 and drops the rest.
    ''' </summary>
    Shared Sub FillPaymentCyclsesByIds(ByVal Usercontrol As SelectableUserControl, ByVal Ids As String)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim PaymentCyclesList As New List(Of ListItem)
        ProductData = New DataSet
        Try
            ProductData = SystemSettings.GetBillingCycles(ProductData, "BillingCycle")
            For Each Row As DataRow In ProductData.Tables(0).Rows
                ' The Ids string is split again for every row; the result is the same each time.
                If Ids.ToListOfString(","c).Contains(Row.Item("CycleId").ToString) Then
                    PaymentCyclesList.Add(New ListItem(Resources.Content.ResourceManager.GetString(Row.Item("Trans_Id")), Row.Item("CycleId")))
                End If
            Next
            Usercontrol.FillSelectable(PaymentCyclesList, "", True, False)
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Lists active resellers visible to the current sub-reseller and staff role. It keeps only
    ''' rows with ResellerType 0, shows "Name [CustCompanyName]" and uses OwnerId as the value.
    ''' </summary>
    Shared Sub FillResellers(ByVal Usercontrol As SelectableUserControl)
        Dim ret As Boolean = True
        Dim Resellers As New List(Of ListItem)
        Dim mResellerList As DataTable
        Try
            mResellerList = ResellerHosting.GetActiveResellers(Helper.SubResellerId, Helper.StaffRoleId)
            For Each row As DataRow In mResellerList.Rows
                If row("ResellerType") = 0 Then
                    ' For Name "North" and CustCompanyName "Host", the text becomes "North
                    ' [Host]".
                    Resellers.Add(New ListItem(String.Format("{0} [{1}]", row("Name"), row("CustCompanyName")), row.Item("OwnerId")))
                End If


            Next
            Usercontrol.FillSelectable(Resellers, "", True, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Lists the domain billing cycles allowed for the given minimum term.
    ''' </summary>
    Shared Sub FillPaymentCyclesOfTLD(ByVal Usercontrol As SelectableUserControl, ByVal MinimumTerm As String)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim PaymentCyclesList As New List(Of ListItem)
        ProductData = New DataSet
        Try
            ' MinimumTerm is converted to Integer here; a non-numeric value throws, the Catch
            ' swallows it and the control stays unfilled.
            ProductData = SystemSettings.GetDomainSelectableCycles(ProductData, "BillingCycle", CType(MinimumTerm, Integer))
            For Each Row As DataRow In ProductData.Tables(0).Rows
                PaymentCyclesList.Add(New ListItem(Resources.Content.ResourceManager.GetString(Row.Item("Trans_Id")), Row.Item("CycleId")))
            Next
            Usercontrol.FillSelectable(PaymentCyclesList, "", True, False)
            ProductData = Nothing

        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Returns the company's payment groups as PGName/PGID pairs. A CompanyID that does not convert
    ''' to Integer gives an empty list.
    ''' </summary>
    Shared Function FillPaymentGroups(ByVal CompanyID As String) As List(Of ListItem)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim PaymentGroups As New List(Of ListItem)
        ProductData = New DataSet

        Try
            ProductData = SystemSettings.GetPaymentGroupsOfCompany(CType(CompanyID, Integer), ProductData, "PaymentGroups")
            For Each Row As DataRow In ProductData.Tables(0).Rows
                PaymentGroups.Add(New ListItem(Row.Item("PGName"), Row.Item("PGID")))
            Next

            ProductData = Nothing
        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try


        Return PaymentGroups

    End Function
    ''' <summary>
    ''' Same query as the function above, but fills the control directly. On any failure,
    ''' FillSelectable is not reached.
    ''' </summary>
    Shared Sub FillPaymentGroups(ByVal CompanyID As String, ByVal Usercontrol As SelectableUserControl)
        Dim ret As Boolean = True
        Dim ProductData As DataSet
        Dim PaymentGroups As New List(Of ListItem)
        ProductData = New DataSet

        Try
            ProductData = SystemSettings.GetPaymentGroupsOfCompany(CType(CompanyID, Integer), ProductData, "PaymentGroups")
            For Each Row As DataRow In ProductData.Tables(0).Rows
                PaymentGroups.Add(New ListItem(Row.Item("PGName"), Row.Item("PGID")))
            Next
            Usercontrol.FillSelectable(PaymentGroups, "", True, False)
            ProductData = Nothing


        Catch ex As Exception
            ProductData = Nothing
        Finally

        End Try



    End Sub
    ''' <summary>
    ''' Preselects the package's stored billing cycles and payment groups. Either control may be
    ''' Nothing and is then skipped. A control that already has a selection is left alone.
    ''' </summary>
    Shared Sub SetSelectedPaymentGroupsAndCycles(ByVal UCPaymentCycles As SelectableUserControl, ByVal UCPaymentGroups As SelectableUserControl, ByVal PROID As String)
        Dim dr As SqlClient.SqlDataReader
        Dim tlist As New List(Of String)

        If UCPaymentCycles IsNot Nothing AndAlso UCPaymentCycles.SelectedCount = 0 Then
            dr = Products.GetPackageCycles(PROID)
            While (dr.Read())
                tlist.Add(dr("CycleId"))
            End While
            ' The second argument to SetSelectedItemsByValue is True in every call in this file.
            UCPaymentCycles.SetSelectedItemsByValue(tlist, True)


        End If

        If UCPaymentGroups IsNot Nothing AndAlso UCPaymentGroups.SelectedCount = 0 Then
            dr = Products.GetPackagePaymentGroups(PROID)
            ' A fresh list, so the cycle ids gathered above are not also applied as payment-group
            ' ids.
            tlist = New List(Of String)

            Do While dr.Read
                tlist.Add(dr("PGID"))

            Loop
            dr.Close()


            UCPaymentGroups.SetSelectedItemsByValue(tlist, True)


        End If

    End Sub

    ''' <summary>
    ''' Like the payment-group half of SetSelectedPaymentGroupsAndCycles, but reads the groups from
    ''' the package's resource prices.
    ''' </summary>
    Shared Sub SetSelectedPaymentGroupsFromResourcePrices(ByVal UCPaymentGroups As SelectableUserControl, ByVal PROID As String)
        Dim dr As SqlClient.SqlDataReader
        Dim tlist As New List(Of String)
        If UCPaymentGroups IsNot Nothing AndAlso UCPaymentGroups.SelectedCount = 0 Then
            dr = Products.GetPackagePaymentGroupsFromResourcePrices(PROID)
            tlist = New List(Of String)

            Do While dr.Read
                tlist.Add(dr("PGID"))

            Loop
            dr.Close()


            UCPaymentGroups.SetSelectedItemsByValue(tlist, True)


        End If


    End Sub
    ''' <summary>
    ''' Preselects the stored upgrade and downgrade targets (PackageIdToSwitch) for the package.
    ''' Unlike SetSelectedPaymentGroupsAndCycles, it does not check the controls for Nothing.
    ''' </summary>
    Shared Sub SetUpgradeDowngradeFromDatabase(ByVal UCProductUpgrade As SelectableUserControl, ByVal UCProductDowngrade As SelectableUserControl, ByVal PROID As String, ByVal CompanyID As String)
        Dim dr As SqlClient.SqlDataReader
        Dim tlist As New List(Of String)
        'Get Upgrade IDs from db
        If UCProductUpgrade.SelectedCount = 0 Then
            Try
                ' If the query or a read fails, the Catch swallows it and the ids read so far are
                ' still applied below.
                dr = Products.GetPackageUpGrades(PROID, CompanyID)
                While dr.Read
                    tlist.Add(dr("PackageIdToSwitch"))
                End While
                dr.Close()
            Catch ex As Exception
                dr = Nothing
            Finally
            End Try
            UCProductUpgrade.SetSelectedItemsByValue(tlist, True)
        End If
        ' Reset so downgrade targets are not mixed with the upgrade ids just applied.
        tlist = New List(Of String)
        'Get Downgrade IDs from db
        If UCProductDowngrade.SelectedCount = 0 Then
            Try
                ' Same pattern as the upgrade query; a failure leaves only the ids read before it.
                dr = Products.GetPackageDownGrades(PROID, CompanyID)
                While dr.Read
                    tlist.Add(dr("PackageIdToSwitch"))
                End While
                dr.Close()
            Catch ex As Exception
                dr = Nothing
            Finally
            End Try
            UCProductDowngrade.SetSelectedItemsByValue(tlist, True)
        End If

    End Sub
    ''' <summary>
    ''' Preselects the package's stored add-ons by AddOnTypeId, only when the control has no
    ''' selection yet.
    ''' </summary>
    Shared Sub SetAddonFromDatabase(ByVal UCAddons As SelectableUserControl, ByVal PROID As String, ByVal CompanyID As String)

        Dim tlist As New List(Of String)

        If UCAddons.SelectedCount = 0 Then
            Dim dr As SqlClient.SqlDataReader
            Try
                ' Errors from the query or from reading are swallowed, and whatever ids were
                ' collected are still used.
                dr = Products.GetPackagesAddOn(PROID, CompanyID)

                While dr.Read
                    tlist.Add(dr("AddOnTypeId"))
                End While
                dr.Close()
            Catch ex As Exception

            Finally

            End Try
            dr = Nothing
            Try

                ' Wrapped on its own, so a failure while selecting items is also swallowed and the
                ' method returns normally.
                UCAddons.SetSelectedItemsByValue(tlist, True)
            Catch ex As Exception
            End Try

        End If

    End Sub
End Class
