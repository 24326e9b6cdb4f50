Imports RendaVik.TalriRel.Utility
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.Script.Services
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the object the owner drop-downs read: show, initialValue and an items array of
    ''' {text, value} pairs.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function GetOwners()
        ' The whole body runs as a lambda passed to InPageScriptMethodExecutor.Execute, and
        ' whatever Execute returns becomes the web method's result. The method itself declares no
        ' return type, so it returns Object.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' The thread culture is set before anything else,
                                                      ' and in particular before the SelectCompanyName
                                                      ' resource text is read further down.
                                                      SetThreadCulture()
                                                      Dim retval As String
                                                      Dim objJsonParent As New JObject
                                                      ' objJsonArray collects the {text, value} items and
                                                      ' is attached under "items" only at the very end,
                                                      ' after all reordering is done.
                                                      Dim objJsonArray As New JArray
                                                      ' Customers and their contacts get a hidden
                                                      ' single-item list of their own company, with no
                                                      ' database call.
                                                      If Helper.IsLoggedInAsCustomer Or Helper.IsLoggedInAsCustomerContact Then
                                                          ' On this path the item text is the fixed literal
                                                          ' "Owner", not a resource string. The value is the
                                                          ' session CompanyId exactly as it is stored in
                                                          ' session.
                                                          objJsonArray.Add(New JObject(New JProperty("text", "Owner"), New JProperty("value", HttpContext.Current.Session("CompanyId"))))
                                                          objJsonParent.Add(New JProperty("show", False))
                                                          objJsonParent.Add(New JProperty("initialValue", HttpContext.Current.Session("CompanyId")))
                                                          objJsonParent.Add(New JProperty("items", objJsonArray))
                                                          ' JsonConvert.SerializeObject with no formatting
                                                          ' argument writes compact JSON, so both exits of
                                                          ' this method return the same compact shape.
                                                          retval = JsonConvert.SerializeObject(objJsonParent)
                                                          ' Returning here skips the cookie, the database read
                                                          ' and the employee and sub-reseller checks entirely,
                                                          ' so none of them affect customer sessions.
                                                          Return retval
                                                      End If
                                                      ' Request.Cookies returns Nothing when no
                                                      ' OwnerOption cookie was sent. The cookie is typed
                                                      ' as Object, so the .Value read below is late-bound.
                                                      Dim oCookie As Object = HttpContext.Current.Request.Cookies("OwnerOption")
                                                      ' ownerId starts as the session company and may be
                                                      ' overwritten by the cookie or the sub-reseller
                                                      ' rule. It ends up as the initialValue sent to the
                                                      ' client.
                                                      Dim ownerId As String = CStr(HttpContext.Current.Session("CompanyId"))
                                                      ' sessionDefault takes the same session value but is
                                                      ' never changed by the cookie. It picks the query
                                                      ' and the reordering, and it is the value that
                                                      ' sub-resellers are forced back to.
                                                      Dim sessionDefault As String = CStr(HttpContext.Current.Session("CompanyId"))
                                                      ' The OwnerOption cookie is only honoured for
                                                      ' company "1" sessions. Every other session stays on
                                                      ' its own CompanyId whatever the cookie holds.
                                                      If oCookie IsNot Nothing And HttpContext.Current.Session("CompanyId") = "1" Then
                                                          ' A cookie value of "0" is mapped to "-1", the value
                                                          ' of the select-company placeholder added below, so
                                                          ' the drop-down opens on that placeholder.
                                                          ownerId = IIf(oCookie.Value.ToString = "0", "-1", oCookie.Value)
                                                      End If
                                                      ' A missing company id or the literal text
                                                      ' "undefined" falls back to the session company.
                                                      ' sessionDefault is kept apart from ownerId so the
                                                      ' choice of query below never depends on the cookie.
                                                      If ownerId Is Nothing Or ownerId = "undefined" Then
                                                          ' For example, a company "1" session whose cookie
                                                          ' holds "undefined" ends with ownerId "1", while a
                                                          ' cookie holding "0" ends with "-1".
                                                          ownerId = sessionDefault
                                                      End If

                                                      ' showOwnerOnSal starts False, so any session that
                                                      ' fails the employee test below gets show false.
                                                      Dim showOwnerOnSal As Boolean = False
                                                      ' The reader is declared outside the Try and set to
                                                      ' Nothing, so the Finally block can test whether a
                                                      ' query ever returned one.
                                                      Dim objDR As System.Data.SqlClient.SqlDataReader = Nothing
                                                      Try
                                                          ' Company "1" lists every owner; any other company
                                                          ' gets only its own row.
                                                          If sessionDefault = "1" Then
                                                              ' The all-owners reader must supply CompanyName,
                                                              ' FirstName, LastName and CompanyID, because the
                                                              ' loop below reads those columns from every row.
                                                              objDR = RendaVik.TalriRel.DBCore.SystemSettings.GetOwners()
                                                          Else
                                                              ' For any other company only that company's row is
                                                              ' fetched, using the unchanged session id rather
                                                              ' than any cookie value.
                                                              objDR = RendaVik.TalriRel.DBCore.SystemSettings.GetCompany(sessionDefault)
                                                          End If

                                                          ' Read returns False once the rows run out. A reader
                                                          ' with no rows leaves objJsonArray empty, and the
                                                          ' loop simply does not run.
                                                          Do While objDR.Read()
                                                              ' Item text is "CompanyName [FirstName LastName]",
                                                              ' for example "Acme [First Last]", and value is the
                                                              ' CompanyID.
                                                              objJsonArray.Add(New JObject(New JProperty("text", objDR("CompanyName") & " [" & objDR("FirstName") & " " & objDR("LastName") & "]"), New JProperty("value", objDR("CompanyID"))))
                                                          Loop
                                                          ' Closed as soon as the rows are read. The Finally
                                                          ' block only has work when an exception skipped this
                                                          ' line.
                                                          objDR.Close()

                                                          ' The final order for company "1" is the "-1"
                                                          ' placeholder, then company 1, then the remaining
                                                          ' owners in reader order. The CompanyID 1 row is
                                                          ' moved, not duplicated.
                                                          If sessionDefault = "1" Then
                                                              ' This finds the first item whose value, converted
                                                              ' with CStr, equals "1". The comparison is on
                                                              ' strings, so a CompanyID of the number 1 matches.
                                                              Dim objMPObj As JObject = objJsonArray.FirstOrDefault(Function(o) CStr(o("value")) = "1")
                                                              ' Removing the item before AddFirst is what turns
                                                              ' this into a move rather than a copy.
                                                              objJsonArray.Remove(objMPObj)
                                                              ' After this step company 1 is at index 0. For
                                                              ' example, reader order 5, 1, 3 becomes 1, 5, 3.
                                                              objJsonArray.AddFirst(objMPObj)
                                                              ' A second AddFirst pushes the placeholder in front
                                                              ' of company 1, so the example becomes -1, 1, 5, 3.
                                                              ' Swapping these two calls would put company 1 ahead
                                                              ' of the placeholder.
                                                              objJsonArray.AddFirst(New JObject(New JProperty("text", Resources.Content.SelectCompanyName), New JProperty("value", "-1")))
                                                          End If
                                                          ' The picker is visible only to employees of company
                                                          ' "1" (EmployeeId above 0). The sub-reseller check
                                                          ' below hides it again, so it must stay after this
                                                          ' one.
                                                          If HttpContext.Current.Session("CompanyId") = "1" AndAlso Not HttpContext.Current.Session("EmployeeId") Is Nothing AndAlso HttpContext.Current.Session("EmployeeId") > 0 Then
                                                              ' This point is reached only when the session
                                                              ' company is "1" and a non-null EmployeeId compares
                                                              ' greater than 0. The comparison is late-bound
                                                              ' against whatever type the session holds.
                                                              showOwnerOnSal = True
                                                          End If
                                                          ' A sub-reseller loses both any cookie choice and
                                                          ' the visible picker, even when it passed the
                                                          ' employee test just above.
                                                          If Helper.IsSubReseller Then
                                                              ' Resetting ownerId here means initialValue for
                                                              ' sub-resellers is always their session company,
                                                              ' never "-1" or a cookie value.
                                                              ownerId = sessionDefault
                                                              showOwnerOnSal = False
                                                          End If
                                                      Catch ex As Exception
                                                          ' The exception is rethrown unchanged. The Catch
                                                          ' adds nothing, and the Finally below still runs.
                                                          Throw
                                                      Finally
                                                          ' objDR is still Nothing if GetOwners or GetCompany
                                                          ' itself threw, so this test avoids calling IsClosed
                                                          ' on nothing.
                                                          If objDR IsNot Nothing Then
                                                              ' The reader is closed here only if the normal Close
                                                              ' after the loop was skipped by an exception.
                                                              If objDR.IsClosed = False Then objDR.Close()
                                                          End If
                                                      End Try
                                                      objDR = Nothing

                                                      ' The keys are added in the order show,
                                                      ' initialValue, items, and the serialized JSON keeps
                                                      ' that order.
                                                      objJsonParent.Add(New JProperty("show", showOwnerOnSal))
                                                      ' initialValue is "-1", a cookie value or the
                                                      ' session company. It is not checked against the
                                                      ' items list.
                                                      objJsonParent.Add(New JProperty("initialValue", ownerId))
                                                      ' The array is attached after the reorder, so the
                                                      ' client receives the placeholder-first order.
                                                      objJsonParent.Add(New JProperty("items", objJsonArray))
                                                      retval = JsonConvert.SerializeObject(objJsonParent)
                                                      ' This returns the compact JSON string to Execute.
                                                      Return retval
                                                  End Function)
    End Function

    ''' <summary>
    ''' Returns a bare JSON array of {text, value, selected} items with selected always false.
    ''' Unlike the owner lists, there is no show/initialValue wrapper.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function GetCustomers()
        ' This runs through the same executor as the owner lists, but its result is a bare array
        ' rather than a wrapped object.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' Here the culture call is made through Helper
                                                      ' explicitly, while GetOwners calls SetThreadCulture
                                                      ' without qualification.
                                                      Helper.SetThreadCulture()
                                                      Dim retval As String
                                                      ' Items is declared outside the Try so the Catch
                                                      ' block can still serialize whatever items were
                                                      ' added before the error.
                                                      Dim Items As New JArray
                                                      Dim objJSONitem As JObject
                                                      ' initialClient holds the current item's CustomerId
                                                      ' as text and becomes the item's value.
                                                      Dim initialClient As String
                                                      Dim formattedName As String
                                                      ' One Try wraps both the customer branch and the
                                                      ' staff branch, so the "no record" handling below
                                                      ' applies to either branch.
                                                      Try
                                                          ' A customer gets exactly one item, their own
                                                          ' record, and no placeholder.
                                                          If Helper.IsLoggedInAsCustomer = True Then
                                                              ' The lookup uses both the session CustomerId and
                                                              ' the session CompanyId. Using disposes the reader
                                                              ' even if a column read throws.
                                                              Using objDr = RendaVik.TalriRel.DBCore.Clients.GetCustomer(HttpContext.Current.Session("CustomerId"), HttpContext.Current.Session("CompanyId"))
                                                                  ' Only the first row the reader returns is used, and
                                                                  ' no loop follows.
                                                                  objDr.Read()
                                                                  initialClient = objDr("CustomerId")
                                                                  objJSONitem = New JObject
                                                                  formattedName = objDr("FirstName") & " " & objDr("LastName")
                                                                  ' CompanyName is compared with the empty string
                                                                  ' through late binding. The " - Company" suffix is
                                                                  ' added only when the name is non-empty.
                                                                  If objDr("CompanyName") <> "" Then
                                                                      formattedName &= " - " & objDr("CompanyName")
                                                                  End If
                                                                  ' Trimming and then stripping leading dashes keeps
                                                                  ' the label readable when the names are blank. With
                                                                  ' empty first and last names and company Acme, the
                                                                  ' raw text "  - Acme" becomes "Acme".
                                                                  formattedName = formattedName.Trim().TrimStart("-"c).Trim()
                                                                  ' The cleaned name becomes the text, for example
                                                                  ' "First Last - Acme".
                                                                  objJSONitem("text") = formattedName
                                                                  objJSONitem("value") = initialClient
                                                                  ' selected is always written as False, so the client
                                                                  ' decides which item to preselect.
                                                                  objJSONitem("selected") = False
                                                                  Items.Add(objJSONitem)
                                                                  ' The explicit Close comes before the Using block
                                                                  ' disposes the reader, and disposing it again at End
                                                                  ' Using is harmless.
                                                                  objDr.Close()
                                                              End Using
                                                          Else
                                                              ' A CustomPage is created once before the loop, so
                                                              ' every row is tested against the same SubResellerID
                                                              ' value.
                                                              Dim objMPCustomPage As New CustomPage
                                                              Dim objDT As DataTable
                                                              ' All customers are loaded into a DataTable, and
                                                              ' every filter below is applied here in code rather
                                                              ' than in the query.
                                                              objDT = RendaVik.TalriRel.DBCore.Clients.GetAllCustomers()
                                                              ' Rows are visited in the DataTable's order, and
                                                              ' that order is kept in the output after the
                                                              ' placeholder.
                                                              For Each drow As DataRow In objDT.Rows
                                                                  ' Resellers see only customers of their own company.
                                                                  ' Other non-customer sessions see customers of every
                                                                  ' company.
                                                                  If Helper.IsLoggedInAsReseller Then
                                                                      ' The row's CompanyId is compared with the session
                                                                      ' CompanyId through late binding. A mismatch skips
                                                                      ' the row for resellers only.
                                                                      If drow("CompanyId") <> HttpContext.Current.Session("CompanyId") Then
                                                                          ' Continue For skips the name formatting and the add
                                                                          ' for a row from another company.
                                                                          Continue For
                                                                      End If
                                                                  End If

                                                                  ' Company admins are never listed. A SubResellerID
                                                                  ' of zero or less keeps every remaining customer; a
                                                                  ' positive one keeps only that sub-reseller's
                                                                  ' customers.
                                                                  If (drow("IsCompanyAdmin") <> True AndAlso (objMPCustomPage.SubResellerID <= 0 _
                                                                      Or objMPCustomPage.SubResellerID = drow("SubResellerID"))) Then
                                                                      ' The display name is built as "FirstName LastName",
                                                                      ' and the company and id are appended after it.
                                                                      formattedName = drow("FirstName") & " " & drow("LastName")
                                                                      If drow("CompanyName") <> "" Then
                                                                          formattedName &= " - " & drow("CompanyName")
                                                                      End If
                                                                      ' The customer id is appended so customers with the
                                                                      ' same name and company stay distinguishable, e.g.
                                                                      ' "First Last - Acme - 42".
                                                                      formattedName &= " - " & drow("CustomerId")
                                                                      ' This is the same clean-up as the customer path.
                                                                      ' With blank names, company Acme and id 42, the raw
                                                                      ' text "  - Acme - 42" becomes "Acme - 42".
                                                                      formattedName = formattedName.Trim().TrimStart("-"c).Trim()
                                                                      ' CStr makes the value a JSON string, for example
                                                                      ' "42", not a number.
                                                                      initialClient = CStr(drow("CustomerId"))
                                                                      objJSONitem = New JObject
                                                                      objJSONitem("text") = formattedName
                                                                      objJSONitem("value") = initialClient
                                                                      objJSONitem("selected") = False
                                                                      ' Only rows that pass the company filter, the admin
                                                                      ' check and the sub-reseller check reach this point.
                                                                      Items.Add(objJSONitem)

                                                                  End If

                                                              Next


                                                              ' The "-1" placeholder is inserted after filtering
                                                              ' so it always sits at index 0. It is only added for
                                                              ' non-customer sessions.
                                                              Dim InsertJObject As New JObject
                                                              ' The placeholder text comes from the GN0000934
                                                              ' resource, so it follows the thread culture that
                                                              ' was set at the start.
                                                              InsertJObject("text") = Resources.Content.GN0000934
                                                              InsertJObject("value") = "-1"
                                                              InsertJObject("selected") = False
                                                              ' Insert at index 0 puts the placeholder ahead of
                                                              ' every customer, even when no customer passed the
                                                              ' filters.
                                                              Items.Insert(0, InsertJObject)
                                                          End If
                                                          ' JArray.ToString writes indented JSON.
                                                          retval = Items.ToString
                                                      Catch ex As Exception
                                                          ' An error whose message contains "no record" (any
                                                          ' case) counts as an empty result and returns
                                                          ' whatever items were built before it. Any other
                                                          ' error is rethrown as MPValidationException with
                                                          ' the same message.
                                                          If ex.Message.ToLower.Contains("no record") = False Then
                                                              ' Only the message is passed on: the new
                                                              ' MPValidationException carries the text but not the
                                                              ' original exception's type.
                                                              Throw New MPValidationException(ex.Message)
                                                          End If
                                                          retval = Items.ToString
                                                      End Try
                                                      ' On success or on a "no record" error the result is
                                                      ' the indented array text.
                                                      Return retval

                                                  End Function)

    End Function

    ''' <summary>
    ''' This has the same flow and output shape as GetOwners. The only difference is the
    ''' ResellerType filter in the read loop, so a change to one usually belongs in both.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function FillOwnersWithoutComissionBasedResellers()
        ' Like GetOwners, the body is a lambda handed to InPageScriptMethodExecutor.Execute.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      SetThreadCulture()
                                                      Dim retval As String
                                                      Dim objJsonParent As New JObject
                                                      Dim objJsonArray As New JArray
                                                      ' Customers and contacts take the same early exit as
                                                      ' in GetOwners, so the ResellerType filter never
                                                      ' applies to them.
                                                      If Helper.IsLoggedInAsCustomer Or Helper.IsLoggedInAsCustomerContact Then
                                                          ' The single item is again the literal "Owner" with
                                                          ' the session CompanyId as its value.
                                                          objJsonArray.Add(New JObject(New JProperty("text", "Owner"), New JProperty("value", HttpContext.Current.Session("CompanyId"))))
                                                          objJsonParent.Add(New JProperty("show", False))
                                                          objJsonParent.Add(New JProperty("initialValue", HttpContext.Current.Session("CompanyId")))
                                                          objJsonParent.Add(New JProperty("items", objJsonArray))
                                                          retval = JsonConvert.SerializeObject(objJsonParent)
                                                          ' This return skips the cookie, the query and the
                                                          ' filter, just as in GetOwners.
                                                          Return retval
                                                      End If
                                                      ' These are the same cookie and fallback rules as
                                                      ' GetOwners: the cookie only counts for company "1",
                                                      ' and "0" maps to the "-1" placeholder.
                                                      Dim oCookie As Object = HttpContext.Current.Request.Cookies("OwnerOption")
                                                      ' ownerId can be replaced by the cookie or the
                                                      ' sub-reseller rule, while sessionDefault on the
                                                      ' next line stays fixed.
                                                      Dim ownerId As String = CStr(HttpContext.Current.Session("CompanyId"))
                                                      Dim sessionDefault As String = CStr(HttpContext.Current.Session("CompanyId"))
                                                      ' Only company "1" sessions reach the cookie
                                                      ' mapping.
                                                      If oCookie IsNot Nothing And HttpContext.Current.Session("CompanyId") = "1" Then
                                                          ' A cookie "0" becomes "-1", and any other cookie
                                                          ' value is used as it is.
                                                          ownerId = IIf(oCookie.Value.ToString = "0", "-1", oCookie.Value)
                                                      End If
                                                      If ownerId Is Nothing Or ownerId = "undefined" Then
                                                          ' A missing or "undefined" ownerId falls back to the
                                                          ' unchanged session company.
                                                          ownerId = sessionDefault
                                                      End If

                                                      ' The picker stays hidden unless the employee test
                                                      ' below sets this flag.
                                                      Dim showOwnerOnSal As Boolean = False
                                                      ' The reader is declared before the Try so the
                                                      ' Finally can see it.
                                                      Dim objDR As System.Data.SqlClient.SqlDataReader = Nothing
                                                      Try
                                                          If sessionDefault = "1" Then
                                                              ' Company "1" reads every owner, and the
                                                              ' ResellerType filter then trims that list.
                                                              objDR = RendaVik.TalriRel.DBCore.SystemSettings.GetOwners()
                                                          Else
                                                              ' Other companies read only their own row, which may
                                                              ' then be filtered out.
                                                              objDR = RendaVik.TalriRel.DBCore.SystemSettings.GetCompany(sessionDefault)
                                                          End If

                                                          ' The loop runs once per reader row and does nothing
                                                          ' when there are none.
                                                          Do While objDR.Read()
                                                              ' Rows whose ResellerType is false are skipped. For
                                                              ' companies other than "1" this includes the
                                                              ' session's own row, which can leave items empty.
                                                              If Not CBool(objDR("ResellerType")) Then Continue Do
                                                              ' Kept rows use the same "CompanyName [FirstName
                                                              ' LastName]" text and CompanyID value as GetOwners.
                                                              ' For example, ResellerType values 1 true, 5 false,
                                                              ' 3 true leave items 1 and 3.
                                                              objJsonArray.Add(New JObject(New JProperty("text", objDR("CompanyName") & " [" & objDR("FirstName") & " " & objDR("LastName") & "]"), New JProperty("value", objDR("CompanyID"))))
                                                          Loop
                                                          ' The reader is closed right after the loop, so the
                                                          ' Finally block only closes it when an exception cut
                                                          ' the loop short.
                                                          objDR.Close()

                                                          ' This is the same ordering as GetOwners:
                                                          ' placeholder first, then company 1, then the rest.
                                                          If sessionDefault = "1" Then
                                                              ' The lookup for value "1" runs over the filtered
                                                              ' list, not the full reader output.
                                                              Dim objMPObj As JObject = objJsonArray.FirstOrDefault(Function(o) CStr(o("value")) = "1")
                                                              objJsonArray.Remove(objMPObj)
                                                              ' Removing and then re-adding the item moves company
                                                              ' 1 to the front without duplicating it.
                                                              objJsonArray.AddFirst(objMPObj)
                                                              ' The placeholder goes in last and so lands at index
                                                              ' 0, ahead of company 1.
                                                              objJsonArray.AddFirst(New JObject(New JProperty("text", Resources.Content.SelectCompanyName), New JProperty("value", "-1")))
                                                          End If
                                                          ' This is the same visibility rule as GetOwners. It
                                                          ' is shown only to company "1" employees, and the
                                                          ' sub-reseller check below must follow it.
                                                          If HttpContext.Current.Session("CompanyId") = "1" AndAlso Not HttpContext.Current.Session("EmployeeId") Is Nothing AndAlso HttpContext.Current.Session("EmployeeId") > 0 Then
                                                              ' The flag is set only for company "1" sessions
                                                              ' whose EmployeeId is present and greater than 0.
                                                              showOwnerOnSal = True
                                                          End If
                                                          If Helper.IsSubReseller Then
                                                              ' Sub-resellers are pinned back to their session
                                                              ' company, so any cookie choice is dropped.
                                                              ownerId = sessionDefault
                                                              ' This overrides the employee test above, which is
                                                              ' why the order of the two checks matters.
                                                              showOwnerOnSal = False
                                                          End If
                                                      Catch ex As Exception
                                                          ' The exception is rethrown unchanged after the
                                                          ' Finally has closed the reader.
                                                          Throw
                                                      Finally
                                                          If objDR IsNot Nothing Then
                                                              ' The reader is closed only if it is still open.
                                                              If objDR.IsClosed = False Then objDR.Close()
                                                          End If
                                                      End Try
                                                      ' The local reference is cleared once the reader has
                                                      ' been closed.
                                                      objDR = Nothing

                                                      ' The keys are added in the same order as GetOwners:
                                                      ' show, then initialValue, then items.
                                                      objJsonParent.Add(New JProperty("show", showOwnerOnSal))
                                                      objJsonParent.Add(New JProperty("initialValue", ownerId))
                                                      ' The items list may be empty for a non-"1" company
                                                      ' whose own row was filtered out.
                                                      objJsonParent.Add(New JProperty("items", objJsonArray))
                                                      retval = JsonConvert.SerializeObject(objJsonParent)
                                                      ' As in GetOwners, the result is compact JSON.
                                                      Return retval
                                                  End Function)
    End Function

    ''' <summary>
    ''' UseHttpGet:=False means this method is called with POST, while most of the list methods here
    ''' use GET.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=False)>
    Public Function GetMenu(ByVal referrer As String)
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' referrer is passed to Helper.GetMenu as received,
                                                      ' and its result is returned unchanged.
                                                      Return Helper.GetMenu(referrer)
                                                  End Function)
    End Function
    ''' <summary>
    ''' This is a GET method. CompanyId comes from the request and goes straight to the helper.
    ''' </summary>
    <WebMethod(EnableSession:=True),
    ScriptMethod(UseHttpGet:=True)>
    Public Function GetSubResellers(ByVal CompanyId As String)
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' The JSON returned by Helper.GetSubResellersJSON is
                                                      ' passed back to the caller as it is.
                                                      Return Helper.GetSubResellersJSON(CompanyId)
                                                  End Function)

    End Function


    ''' <summary>
    ''' This is a GET method that builds no JSON of its own.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function GetStatus()
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      SetThreadCulture()
                                                      ' The culture is set first, and then the helper's
                                                      ' status JSON is returned.
                                                      Return Helper.FillStatusJSON()
                                                  End Function)
    End Function

    ''' <summary>
    ''' This is a POST method. The five Boolean flags and the two ids are all handed to
    ''' FillProductTypesJSON.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=False)>
    Public Function GetProductTypes(ByVal ShowActiveDirectoryType As Boolean, ByVal ShowMiscProductType As Boolean, ByVal ShowDedicatedHostingType As Boolean, ByVal ShowSSLProductType As Boolean, ByVal ShowDomainNameProductType As Boolean, ByVal CompanyId As String, ByVal CustomerId As String)
        ' The values are sanitised before the lambda is built, so the closure captures the cleaned
        ' values.
        CompanyId = Utility.Sanitize(CompanyId)
        ' CustomerId is reassigned as well, so the lambda below sees only the sanitised values.
        CustomerId = Utility.Sanitize(CustomerId)
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' All seven arguments are passed to
                                                      ' FillProductTypesJSON in their declared order.
                                                      Return Helper.FillProductTypesJSON(ShowActiveDirectoryType, ShowMiscProductType, ShowDedicatedHostingType, ShowSSLProductType, ShowDomainNameProductType, CompanyId, CustomerId)
                                                  End Function)
    End Function

    ''' <summary>
    ''' This is a POST method whose only input is the package type text.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=False)>
    Public Function GetActionTypes(ByVal packageType As String)
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' The action types JSON comes entirely from
                                                      ' Helper.FillActionTypesJSON for the given
                                                      ' packageType.
                                                      Return Helper.FillActionTypesJSON(packageType)
                                                  End Function)
    End Function

    ''' <summary>
    ''' This is a POST method that takes a single Boolean flag.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=False)>
    Public Function GetExchServerGroups(ByVal AdvanceManagement As Boolean)
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' The AdvanceManagement flag is passed straight
                                                      ' through to the helper.
                                                      Return Helper.FillExchServerGroupsJSON(AdvanceManagement)
                                                  End Function)
    End Function

    ''' <summary>
    ''' This is a GET method that returns sample values formatted in the current culture, for
    ''' display.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function GetCurrentCulturePreview()
        ' No SetThreadCulture call is made inside this lambda, so the formats come from the thread
        ' culture as it stands when the lambda runs.
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      Dim retval As String
                                                      ' objJSON gets five string properties, one per
                                                      ' format, in the order they are assigned below.
                                                      Dim objJSON As New JObject
                                                      ' The number and currency previews get the same
                                                      ' fixed sample so the two formats can be compared
                                                      ' digit for digit.
                                                      objJSON("number") = Helper.GetCurrentCultureNumberString(12345678900.98745)
                                                      ' The currency preview uses the same Double literal
                                                      ' as the number preview above.
                                                      objJSON("currency") = Helper.GetCurrentCultureCurrencyString(12345678900.98745)
                                                      ' The short time preview is produced by
                                                      ' Helper.GetCurrentCultureShortTimeString with no
                                                      ' argument.
                                                      objJSON("shortTime") = Helper.GetCurrentCultureShortTimeString()
                                                      objJSON("shortDate") = Helper.GetCurrentCultureShortDateString()
                                                      ' The short and long date previews are both produced
                                                      ' without any input, so every sample value is chosen
                                                      ' by the helpers.
                                                      objJSON("longDate") = Helper.GetCurrentCultureLongDateString()
                                                      ' JObject.ToString writes indented JSON, unlike the
                                                      ' compact SerializeObject output of the list
                                                      ' methods.
                                                      retval = objJSON.ToString
                                                      Return retval
                                                  End Function)
    End Function

    ''' <summary>
    ''' This is a GET method that returns whatever Helper.UpdateLocaleDateInfoInCookie returns.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function GetDatePickerUIInfo()
        Return InPageScriptMethodExecutor.Execute(Function()
                                                      ' The helper's return value is passed back without
                                                      ' any change.
                                                      Return Helper.UpdateLocaleDateInfoInCookie()
                                                  End Function)
    End Function

    ''' <summary>
    ''' This is a GET method that builds the drop-down list of Active Directory domains.
    ''' </summary>
    <WebMethod(EnableSession:=True), ScriptMethod(UseHttpGet:=True)>
    Public Function GetDCs()
        ' Execute is called with an explicit Of String type argument here, while the other methods
        ' leave the type to inference.
        Return InPageScriptMethodExecutor.Execute(Of String)(Function()
                                                                 SetThreadCulture()
                                                                 Dim Parent As New JObject
                                                                 ' Items gathers the domain entries, and the
                                                                 ' placeholder is added at the front afterwards.
                                                                 Dim Items As New JArray
                                                                 ' Customers and contacts get a hidden list holding
                                                                 ' only the placeholder. Here value and initialValue
                                                                 ' are the number 0, while the staff path below sends
                                                                 ' the string "0".
                                                                 If Helper.IsLoggedInAsCustomer Or Helper.IsLoggedInAsCustomerContact Then
                                                                     ' The customer placeholder uses the selectAD
                                                                     ' resource text with the numeric value 0.
                                                                     Items.Add(New JObject(New JProperty("text", Resources.Content.selectAD), New JProperty("value", 0)))
                                                                     Parent.Add(New JProperty("show", False))
                                                                     Parent.Add(New JProperty("initialValue", 0))
                                                                     Parent.Add(New JProperty("items", Items))
                                                                     ' This return skips the domain query and the
                                                                     ' visibility checks for customers and contacts.
                                                                     Return JsonConvert.SerializeObject(Parent)
                                                                 End If
                                                                 ' The flag starts False, so only the employee test
                                                                 ' below can make the list visible.
                                                                 Dim showOwnerOnSal As Boolean = False

                                                                 ' Although it is named objDR, this is a DataTable
                                                                 ' and not a reader, so no Close is needed in the
                                                                 ' Finally.
                                                                 Dim objDR As System.Data.DataTable = Nothing
                                                                 Try
                                                                     ' GetDCs is called without parentheses, and its
                                                                     ' table result is checked for Nothing before it is
                                                                     ' used.
                                                                     objDR = RendaVik.TalriRel.DBCore.ActiveDirectory.GetDCs
                                                                     ' A null or empty table is not an error; the list
                                                                     ' then holds only the placeholder.
                                                                     If Not objDR Is Nothing AndAlso objDR.Rows.Count > 0 Then
                                                                         ' Each row becomes one item: ADDomainName is the
                                                                         ' text and ADDomainId is the value.
                                                                         For Each Row As DataRow In objDR.Rows
                                                                             ' A row's ADDomainId is written as whatever type the
                                                                             ' column holds, unlike the string "0" placeholder.
                                                                             Items.Add(New JObject(
                                                                                       New JProperty("text", Row("ADDomainName")),
                                                                                       New JProperty("value", Row("ADDomainId"))))
                                                                         Next
                                                                     End If
                                                                     ' The list is shown only to company "1" employees
                                                                     ' and never to sub-resellers, as in the owner lists.
                                                                     If HttpContext.Current.Session("CompanyId") = "1" AndAlso Not HttpContext.Current.Session("EmployeeId") Is Nothing AndAlso HttpContext.Current.Session("EmployeeId") > 0 Then
                                                                         ' This point is reached only for company "1"
                                                                         ' sessions with a non-null EmployeeId greater than
                                                                         ' 0.
                                                                         showOwnerOnSal = True
                                                                     End If
                                                                     If Helper.IsSubReseller Then
                                                                         ' This overrides the employee result above, so it
                                                                         ' has to come after that check.
                                                                         showOwnerOnSal = False
                                                                     End If
                                                                 Catch ex As Exception
                                                                     ' The exception is rethrown unchanged, with no extra
                                                                     ' handling.
                                                                     Throw
                                                                 Finally
                                                                     ' Only the local reference is cleared here, since a
                                                                     ' DataTable needs no close.
                                                                     objDR = Nothing
                                                                 End Try
                                                                 ' The placeholder is added after the rows so it
                                                                 ' always comes first.
                                                                 Items.AddFirst(New JObject(New JProperty("text", Resources.Content.selectAD), New JProperty("value", "0")))
                                                                 ' show is true only for company "1" employees who
                                                                 ' are not sub-resellers.
                                                                 Parent.Add(New JProperty("show", showOwnerOnSal))
                                                                 ' initialValue is the string "0", which matches the
                                                                 ' placeholder's value, so the list opens on the
                                                                 ' placeholder.
                                                                 Parent.Add(New JProperty("initialValue", "0"))
                                                                 Parent.Add(New JProperty("items", Items))
                                                                 ' The result is compact JSON with the keys in the
                                                                 ' order show, initialValue, items.
                                                                 Return JsonConvert.SerializeObject(Parent)
                                                             End Function)
    End Function

End Class
