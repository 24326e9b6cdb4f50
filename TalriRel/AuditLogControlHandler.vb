' Snapshots the values of the input controls inside an ASP.NET container and stores them in page
' view state in a compact string form. AuditLogControlHandler walks the control tree and skips
' anything it judges hidden. It reads each remaining control's value, keyed by UniqueID plus any
' data-label, and prefixes password-like string values with a marker. MinifiedControlData flattens
' that dictionary into one delimited string for serialization, and DecompressData rebuilds a
' case-insensitive dictionary from it. Save and read calls must use the same view state key, which
' defaults to "ExistingVals" on both sides.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.Utility.Extensions
Imports OboutInc.Editor

''' <summary>
''' Holds a control-value dictionary as one delimited string, and serializes only that string under
''' the name "Data". Example: {"Name": "Ann Lee", "Agree": True, "Tags": ["a","b"]} is stored as
''' Name^=EQUAL=^Ann%20Lee^KVP_CK^Agree^=EQUAL=^bool_true^KVP_CK^Tags^=EQUAL=^^LST_START^a^vbCrlf^b^LST_END^.
''' </summary>
<Serializable()>
Public Class MinifiedControlData
    Implements ISerializable

    ''' <summary>
    ''' Stays Nothing after the parameterless constructor and is String.Empty for a null or empty
    ''' dictionary; both count as empty in IsEmpty and DecompressData.
    ''' </summary>
    Private _compressedData As String

    Public Sub New()
    End Sub

    Public Sub New(controlValues As Dictionary(Of String, Object))
        CompressData(controlValues)
    End Sub

    ''' <summary>
    ''' This deserialization constructor is the counterpart to GetObjectData, so the two must keep
    ''' using the same "Data" name.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        _compressedData = info.GetString("Data")
    End Sub

    Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Data", _compressedData)
    End Sub

    ''' <summary>
    ''' Keys and every string piece go through Uri.EscapeDataString, which escapes '^'. Because of
    ''' that, none of the caret-delimited markers can appear inside encoded data, and splitting on
    ''' them while decoding is unambiguous.
    ''' </summary>
    Private Sub CompressData(controlValues As Dictionary(Of String, Object))
        If controlValues Is Nothing OrElse controlValues.Count = 0 Then
            _compressedData = String.Empty
            Return
        End If

        Dim sb As New StringBuilder()
        Dim isFirst As Boolean = True

        For Each kvp As KeyValuePair(Of String, Object) In controlValues
            If Not isFirst Then
                sb.Append("^KVP_CK^") ' Entry separator
            End If

            ' Keys are escaped like values, so a key containing spaces or '$' survives the round
            ' trip and cannot contain the key/value separator.
            Dim key As String = UrlEncode(kvp.Key)
            sb.Append(key)
            sb.Append("^=EQUAL=^") ' Key/value separator

            ' A null value is written as the bare token "null". DecompressData turns that token
            ' back into Nothing.
            If kvp.Value Is Nothing Then
                sb.Append("null")
            ElseIf TypeOf kvp.Value Is String Then
                ' A string equal to the null token is written with its first letter percent-encoded.
                Dim encodedText As String = UrlEncode(kvp.Value.ToString())
                ' Uri.UnescapeDataString turns "%6Eull" back into the text "null". Because the raw
                ' token differs from "null", the decoder treats it as a string and not as Nothing.
                If encodedText = "null" Then encodedText = "%6Eull"
                sb.Append(encodedText)
            ElseIf TypeOf kvp.Value Is Boolean Then
                ' Booleans get dedicated tokens so that they decode back to Boolean. Every other
                ' non-string scalar falls through to its ToString text below and comes back as a
                ' String.
                sb.Append(If(CBool(kvp.Value), "bool_true", "bool_false"))
            ElseIf TypeOf kvp.Value Is List(Of String) Then
                ' Handle List(Of String) values
                sb.Append("^LST_START^")
                ' List items are joined with the "^vbCrlf^" marker between the list start and end
                ' markers. An empty list is written as just the two markers.
                Dim list As List(Of String) = DirectCast(kvp.Value, List(Of String))
                If list.Count > 0 Then
                    For i As Integer = 0 To list.Count - 1
                        If i > 0 Then
                            sb.Append("^vbCrlf^")
                        End If
                        sb.Append(UrlEncode(list(i)))
                    Next
                End If
                sb.Append("^LST_END^")
            ElseIf kvp.Value.GetType().IsArray Then
                ' Handle array values
                sb.Append("^ARR_START^")
                ' Any array reaching this branch is cast to String(), so only string arrays are
                ' encoded here.
                Dim arr As String() = DirectCast(kvp.Value, String())
                If arr.Length > 0 Then
                    For i As Integer = 0 To arr.Length - 1
                        If i > 0 Then
                            sb.Append("^vbCrlf^")
                        End If
                        sb.Append(UrlEncode(arr(i)))
                    Next
                End If
                sb.Append("^ARR_END^")
            Else
                ' Scalar values such as numbers and dates are stored as escaped ToString text.
                ' DecompressData returns them as strings, not their original types.
                sb.Append(UrlEncode(kvp.Value.ToString()))
            End If

            isFirst = False
        Next

        _compressedData = sb.ToString()
    End Sub

    ''' <summary>
    ''' The result uses OrdinalIgnoreCase, so lookups by control key ignore letter case. A later
    ''' entry whose key differs only in case overwrites an earlier one.
    ''' </summary>
    Public Function DecompressData() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        If String.IsNullOrEmpty(_compressedData) Then
            Return result
        End If

        Dim entries As String() = _compressedData.Split(New String() {"^KVP_CK^"}, StringSplitOptions.RemoveEmptyEntries)

        For Each entry As String In entries
            If String.IsNullOrEmpty(entry) Then Continue For

            ' Encoded keys and values cannot contain '^', so a well-formed entry splits into
            ' exactly two parts. Entries that split any other way are skipped silently.
            Dim keyValue As String() = entry.Split(New String() {"^=EQUAL=^"}, StringSplitOptions.None)
            If keyValue.Length = 2 Then
                Dim key As String = UrlDecode(keyValue(0))

                ' The raw value is tested against the null and boolean tokens before unescaping. A
                ' string that escapes to exactly "bool_true" or "bool_false" therefore decodes as
                ' a Boolean.
                Select Case keyValue(1)
                    Case "null"
                        result(key) = Nothing
                    Case "bool_true"
                        result(key) = True
                    Case "bool_false"
                        result(key) = False
                    Case Else
                        ' Check if the value is a list
                        Dim value As String = keyValue(1)
                        If value.StartsWith("^LST_START^") AndAlso value.EndsWith("^LST_END^") Then
                            ' Handle List(Of String)
                            Dim cleanValue As String = value.Replace("^LST_START^", "").Replace("^LST_END^", "")
                            ' Because empty items are removed here, an empty list and a list
                            ' holding only empty strings both decode to an empty list.
                            Dim items As String() = cleanValue.Split(New String() {"^vbCrlf^"}, StringSplitOptions.RemoveEmptyEntries)

                            Dim list As New List(Of String)
                            For Each item As String In items
                                list.Add(UrlDecode(item))
                            Next
                            result(key) = list
                        ElseIf value.StartsWith("^ARR_START^") AndAlso value.EndsWith("^ARR_END^") Then
                            ' Handle array
                            Dim cleanValue As String = value.Replace("^ARR_START^", "").Replace("^ARR_END^", "")
                            ' The decoded array is always String(), whatever element type the
                            ' original array had.
                            Dim arr As String() = cleanValue.Split(New String() {"^vbCrlf^"}, StringSplitOptions.RemoveEmptyEntries)
                            For i As Integer = 0 To arr.Length - 1
                                arr(i) = UrlDecode(arr(i))
                            Next
                            result(key) = arr
                        Else
                            ' Regular string value
                            result(key) = UrlDecode(value)
                        End If
                End Select
            End If
        Next

        Return result
    End Function

    Private Function UrlEncode(value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return String.Empty
        End If

        ' Null and empty both map to String.Empty, so a null list item is stored and restored as
        ' an empty string.
        Return Uri.EscapeDataString(value)
    End Function
    Private Function UrlDecode(value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return String.Empty
        End If

        Return Uri.UnescapeDataString(value)
    End Function
    Public ReadOnly Property CompressedSize As Integer
        Get
            ' This is the character count of the encoded string, or 0 after the parameterless
            ' constructor.
            Return If(_compressedData?.Length, 0)
        End Get
    End Property

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return String.IsNullOrEmpty(_compressedData)
        End Get
    End Property
End Class

''' <summary>
''' All members are Shared. GetControlValues builds the dictionary, and the view state helpers wrap
''' it in MinifiedControlData for storage.
''' </summary>
Public Class AuditLogControlHandler

    ''' <summary>
    ''' The key is the control's UniqueID, plus "_" and its data-label with spaces replaced by "$".
    ''' Example: UniqueID ctl00$Main$txtName with data-label "First Name" gives
    ''' ctl00$Main$txtName_First$Name. GetControlValueFromViewState depends on this same key to find
    ''' a control's entry.
    ''' </summary>
    Private Shared Function GetControlDataKey(ctrl As Control) As String
        Dim key = ctrl.UniqueID

        Dim attrName As String = "data-label"
        If TypeOf ctrl Is HtmlControl Then
            Dim htmlCtrl As HtmlControl = DirectCast(ctrl, HtmlControl)
            If htmlCtrl.Attributes(attrName) IsNot Nothing AndAlso Not String.IsNullOrEmpty(htmlCtrl.Attributes(attrName)) Then
                key = String.Format("{0}_{1}", ctrl.UniqueID, htmlCtrl.Attributes(attrName).Replace(" ", "$"))
            End If
        ElseIf TypeOf ctrl Is WebControl Then
            Dim webCtrl As WebControl = DirectCast(ctrl, WebControl)
            If webCtrl.Attributes(attrName) IsNot Nothing AndAlso Not String.IsNullOrEmpty(webCtrl.Attributes(attrName)) Then
                key = String.Format("{0}_{1}", ctrl.UniqueID, webCtrl.Attributes(attrName).Replace(" ", "$"))
            End If
        ElseIf TypeOf ctrl Is UserControl Then
            Dim webCtrl As UserControl = DirectCast(ctrl, UserControl)
            If webCtrl.Attributes(attrName) IsNot Nothing AndAlso Not String.IsNullOrEmpty(webCtrl.Attributes(attrName)) Then
                key = String.Format("{0}_{1}", ctrl.UniqueID, webCtrl.Attributes(attrName).Replace(" ", "$"))
            End If
        End If

        Return key
    End Function

    ''' <summary>
    ''' Controls must be visible and have a non-empty ID. Controls whose value resolves to Nothing
    ''' are left out, so a missing key means no readable value.
    ''' </summary>
    Public Shared Function GetControlValues(container As Control) As Dictionary(Of String, Object)
        Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        For Each ctrl As Control In GetAllControls(container)
            If IsControlVisible(ctrl) AndAlso ctrl.ID IsNot Nothing AndAlso Not String.IsNullOrEmpty(ctrl.ID) Then
                Dim ctrlValue As Object = GetControlValue(ctrl)

                If ctrlValue IsNot Nothing Then
                    ' Dictionary.Add throws if two controls produce the same key under the
                    ' case-insensitive comparer.
                    values.Add(GetControlDataKey(ctrl), ctrlValue)
                End If
            End If
        Next

        Return values
    End Function

    Public Shared Function GetMinifiedControlValues(container As Control) As MinifiedControlData
        Dim controlValues As Dictionary(Of String, Object) = GetControlValues(container)
        Return New MinifiedControlData(controlValues)
    End Function

    ''' <summary>
    ''' If the page or container is Nothing, the call does nothing and leaves any existing view
    ''' state entry untouched.
    ''' </summary>
    Public Shared Sub SaveControlValuesToViewState(p As CustomPage, container As Control, Optional viewStateKey As String = "ExistingVals")
        If p Is Nothing OrElse container Is Nothing Then
            Return
        End If

        Dim minifiedData As MinifiedControlData = GetMinifiedControlValues(container)
        p.SetViewState(viewStateKey, minifiedData)
    End Sub

    ''' <summary>
    ''' This overload stores a caller-built dictionary as is, so values can be any type CompressData
    ''' handles, including Nothing.
    ''' </summary>
    Public Shared Sub SaveControlValuesToViewState(p As CustomPage, viewStateKey As String, values As Dictionary(Of String, Object))
        If p Is Nothing OrElse values Is Nothing Then
            Return
        End If

        Dim minifiedData As New MinifiedControlData(values)
        p.SetViewState(viewStateKey, minifiedData)
    End Sub

    ''' <summary>
    ''' Both a missing entry and an entry of another type yield an empty case-insensitive
    ''' dictionary, so callers never get Nothing.
    ''' </summary>
    Public Shared Function GetControlValuesFromViewState(p As CustomPage, Optional ViewStateKey As String = "ExistingVals") As Dictionary(Of String, Object)
        If p Is Nothing OrElse p.GetViewState(ViewStateKey) Is Nothing Then
            Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        End If

        Dim minifiedData As MinifiedControlData = TryCast(p.GetViewState(ViewStateKey), MinifiedControlData)
        If minifiedData Is Nothing Then
            Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        End If

        Return minifiedData.DecompressData()
    End Function

    Public Shared Function GetControlValueFromViewState(p As CustomPage, childCtrl As Control, Optional ViewStateKey As String = "ExistingVals") As String
        Dim t As Dictionary(Of String, Object) = GetControlValuesFromViewState(p, ViewStateKey)
        ' Dictionary.Item throws KeyNotFoundException when the control had no saved value. CStr
        ' also converts a stored Boolean or list, or fails on it.
        Return CStr(t.Item(GetControlDataKey(childCtrl)))
    End Function

    ''' <summary>
    ''' A missing entry gives a new empty MinifiedControlData. An entry of another type gives
    ''' Nothing through TryCast.
    ''' </summary>
    Public Shared Function GetMinifiedDataFromViewState(p As CustomPage, ViewStateKey As String) As MinifiedControlData
        If p Is Nothing OrElse p.GetViewState(ViewStateKey) Is Nothing Then
            Return New MinifiedControlData()
        End If

        Return TryCast(p.GetViewState(ViewStateKey), MinifiedControlData)
    End Function

    ''' <summary>
    ''' The list holds only value-bearing controls, in tree order, not the containers passed through
    ''' on the way.
    ''' </summary>
    Private Shared Function GetAllControls(container As Control) As List(Of Control)
#Disable Warning IDE1006 ' Naming Styles
        Dim controls As List(Of Control) = New List(Of Control)
#Enable Warning IDE1006 ' Naming Styles
        GetAllControlsRecursive(container, controls)
        Return controls
    End Function

    ''' <summary>
    ''' A value-bearing control is collected without descending into it. Any other visible child
    ''' that has an ID or is a naming container is searched further. An unnamed, non-naming
    ''' container such as a Panel without an ID is not entered.
    ''' </summary>
    Private Shared Sub GetAllControlsRecursive(parent As Control, controls As List(Of Control))
        For Each ctrl As Control In parent.Controls
            If IsControlVisible(ctrl) AndAlso (IsNamingContainer(ctrl) OrElse (ctrl.ID IsNot Nothing AndAlso Not String.IsNullOrEmpty(ctrl.ID))) Then

                ' ListControl already covers DropDownList, RadioButtonList, CheckBoxList and
                ' ListBox. The custom controls and Editor are listed so their inner child controls
                ' are never collected separately.
                If TypeOf ctrl Is TextBox OrElse TypeOf ctrl Is CheckBox OrElse TypeOf ctrl Is RadioButton OrElse TypeOf ctrl Is CheckBoxList OrElse TypeOf ctrl Is HtmlTextArea OrElse TypeOf ctrl Is Editor OrElse TypeOf ctrl Is DropDownList OrElse TypeOf ctrl Is RadioButtonList OrElse TypeOf ctrl Is ListBox OrElse TypeOf ctrl Is ListControl OrElse TypeOf ctrl Is HtmlInputControl OrElse TypeOf ctrl Is SelectableUserControl OrElse TypeOf ctrl Is VirtualDropDownListControl Then
                    controls.Add(ctrl)
                    Continue For
                Else
                    If Not TypeOf ctrl Is SelectableUserControl AndAlso Not TypeOf ctrl Is VirtualDropDownListControl AndAlso Not TypeOf ctrl Is Editor AndAlso ctrl.HasControls() Then
                        ' UpdatePanel content lives in ContentTemplateContainer, so the search
                        ' goes there directly.
                        If TypeOf ctrl Is System.Web.UI.UpdatePanel Then
                            GetAllControlsRecursive(DirectCast(ctrl, System.Web.UI.UpdatePanel).ContentTemplateContainer, controls)
                        ElseIf TypeOf ctrl Is System.Web.UI.WebControls.Wizard Then
                            ' Every wizard step is walked, not only the active one, because
                            ' IsControlVisible treats WizardStep as visible. Per-control
                            ' visibility then decides what is kept.
                            For Each wizStep As WizardStep In DirectCast(ctrl, System.Web.UI.WebControls.Wizard).WizardSteps
                                GetAllControlsRecursive(wizStep, controls)
                            Next
                        ElseIf TypeOf ctrl Is Repeater Then
                            For Each itm As RepeaterItem In DirectCast(ctrl, Repeater).Items
                                ' Only data items are searched, so controls in header, footer and
                                ' separator templates are never collected.
                                If itm.ItemType = ListItemType.Item OrElse itm.ItemType = ListItemType.AlternatingItem Then
                                    For Each childCtrl As Control In itm.Controls
                                        GetAllControlsRecursive(childCtrl, controls)
                                    Next
                                End If
                            Next
                        ElseIf TypeOf ctrl Is GridView Then
                            For Each row As GridViewRow In DirectCast(ctrl, GridView).Rows
                                ' Only data rows are searched, so header, footer and pager rows
                                ' are skipped.
                                If row.RowType = DataControlRowType.DataRow Then
                                    For Each cell As TableCell In row.Cells
                                        GetAllControlsRecursive(cell, controls)
                                    Next
                                End If
                            Next
                        ElseIf TypeOf ctrl Is ListView Then
                            For Each itm As ListViewDataItem In DirectCast(ctrl, ListView).Items
                                GetAllControlsRecursive(itm, controls)
                            Next
                        Else
                            GetAllControlsRecursive(ctrl, controls)
                        End If
                    End If

                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' The walk starts at the control itself and climbs through Parent until it finds a MultiView
    ''' or Wizard or reaches the top.
    ''' </summary>
    Private Shared Function IsInMultiViewOrWizard(control As Control) As Boolean
        Dim parent As Control = control
        While parent IsNot Nothing
            If TypeOf parent Is MultiView OrElse TypeOf parent Is Wizard Then
                Return True
            End If
            parent = parent.Parent
        End While
        Return False
    End Function

    ''' <summary>
    ''' Naming containers are entered even without an ID, because their children may still carry
    ''' IDs.
    ''' </summary>
    Private Shared Function IsNamingContainer(control As Control) As Boolean
        Return GetType(INamingContainer).IsAssignableFrom(control.GetType())
    End Function

    ''' <summary>
    ''' The checks run in order and the first hiding signal wins. The order is server Visible,
    ''' hidden-field type, inline style, attributes, then CSS class.
    ''' </summary>
    Private Shared Function IsControlVisible(ctrl As Control) As Boolean
        ' If it's a WizardStep or View control, consider it visible
        ' These should be traversed even if they have Visible=false
        If TypeOf ctrl Is WizardStep OrElse TypeOf ctrl Is View Then
            ' View and WizardStep are let through so the traversal can reach controls on inactive
            ' views and steps.
            Return True
        End If

        ' Inside a MultiView or Wizard, Control.Visible reports false whenever an ancestor view or
        ' step is inactive. GetActualVisible tries to recover the control's own setting instead.
        If IsInMultiViewOrWizard(ctrl) Then
            If Not GetActualVisible(ctrl) Then
                Return False
            End If
        Else
            If Not ctrl.Visible Then
                Return False
            End If
        End If

        ' Hidden fields are never captured, even when they are visible.
        If TypeOf ctrl Is System.Web.UI.WebControls.HiddenField OrElse TypeOf ctrl Is System.Web.UI.HtmlControls.HtmlInputHidden Then
            Return False
        End If

        If TypeOf ctrl Is HtmlControl Then
            Dim htmlCtrl As HtmlControl = DirectCast(ctrl, HtmlControl)

            ' Check inline style for display:none or visibility:hidden etc.
            If IsElementHiddenByStyle(htmlCtrl.Style) Then
                Return False
            End If

            If IsElementHiddenByAttribute(htmlCtrl.Attributes) Then
                Return False
            End If
        ElseIf TypeOf ctrl Is WebControl Then
            Dim webCtrl As WebControl = DirectCast(ctrl, WebControl)

            ' Check inline style for display:none or visibility:hidden etc.
            If IsElementHiddenByStyle(webCtrl.Style) Then
                Return False
            End If

            If IsElementHiddenByAttribute(webCtrl.Attributes) Then
                Return False
            End If

            ' Check CSS class (server-side only)
            If Not String.IsNullOrEmpty(webCtrl.CssClass) Then
                ' The class is lowercased here because IsHiddenByCssClass matches lowercase
                ' patterns only.
                Dim classLower As String = webCtrl.CssClass.ToLowerInvariant()
                If IsHiddenByCssClass(classLower) Then
                    Return False
                End If
            End If

        ElseIf TypeOf ctrl Is UserControl Then
            Dim webCtrl As UserControl = DirectCast(ctrl, UserControl)

            If IsElementHiddenByAttribute(webCtrl.Attributes) Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' This only changes the result when Visible is false. A true Visible is returned unchanged.
    ''' </summary>
    Private Shared Function GetActualVisible(ctrl As Control) As Boolean
        If Not ctrl.Visible Then
            Dim visibleStr = String.Empty
            If TypeOf ctrl Is HtmlControl Then
                visibleStr = DirectCast(ctrl, HtmlControl).Attributes("data-visible")
            ElseIf TypeOf ctrl Is WebControl Then
                visibleStr = DirectCast(ctrl, WebControl).Attributes("data-visible")
            ElseIf TypeOf ctrl Is UserControl Then
                visibleStr = DirectCast(ctrl, UserControl).Attributes("data-visible")
            End If

            ' An explicit data-visible attribute takes priority and is parsed with the ToBoolean
            ' extension.
            If visibleStr IsNot Nothing AndAlso Not String.IsNullOrEmpty(visibleStr) Then
                Return visibleStr.ToBoolean()
            End If

            ' Fallback to reflection only in MultiView/Wizard context
            Try
                ' This reads the private "flags" field of the runtime type. Any failure, including
                ' a missing field, falls through to the plain Visible value below.
                Dim fieldInfo = ctrl.[GetType]().GetField("flags", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                If fieldInfo IsNot Nothing Then
                    Dim controlFlags As Object = fieldInfo.GetValue(ctrl)

                    If TypeOf controlFlags Is BitVector32 Then
                        Dim flags As BitVector32 = CType(controlFlags, BitVector32)
                        ' The BitVector32 indexer returns true when every bit of mask 4 is set,
                        ' which is the same test as the Integer branch.
                        Return flags(4)
                    ElseIf TypeOf controlFlags Is Integer Then
                        Dim flags As Integer = CInt(controlFlags)
                        Return (flags And 4) = 4
                    Else
                        ' For any other flags type, the result is true whenever its private "data"
                        ' integer is non-zero.
                        Dim dataFieldInfo = controlFlags.[GetType]().GetField("data", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                        If dataFieldInfo IsNot Nothing Then
                            Dim flagsData As Integer = CInt(dataFieldInfo.GetValue(controlFlags))
                            Return flagsData <> 0
                        End If
                    End If
                End If
            Catch
            End Try
        End If

        Return ctrl.Visible
    End Function

    ''' <summary>
    ''' The first matching attribute in the if-chain decides the result. aria-hidden="true",
    ''' aria-selected="false", a non-empty hidden attribute, data-state="hidden", data-show="false"
    ''' and disabled="true"/"disabled" all count as hidden.
    ''' </summary>
    Private Shared Function IsElementHiddenByAttribute(attrCollection As AttributeCollection) As Boolean
        ' Aria/data attributes most likely to reflect intent
        Dim ariaHidden = attrCollection("aria-hidden")
        Dim ariaExpanded = attrCollection("aria-expanded")
        Dim ariaSelected = attrCollection("aria-selected")
        Dim hidden = attrCollection("hidden")
        Dim dataToggle = attrCollection("data-toggle")
        Dim dataState = attrCollection("data-state")
        Dim dataShow = attrCollection("data-show")
        Dim styleAttr = attrCollection("style")
        Dim classAttr = attrCollection("class")
        Dim disabled = attrCollection("disabled")

        Dim isHidden As Boolean = False

        ' Check for attributes directly indicating hidden state
        If ariaHidden IsNot Nothing AndAlso ariaHidden.Equals("true", StringComparison.OrdinalIgnoreCase) Then
            isHidden = True
        ElseIf ariaSelected IsNot Nothing AndAlso ariaSelected.Equals("false", StringComparison.OrdinalIgnoreCase) Then
            ' aria-selected="false" typically indicates inactive state in accordions
            isHidden = True
        ElseIf hidden IsNot Nothing AndAlso Not String.IsNullOrEmpty(hidden) Then
            ' A non-empty 'hidden' attribute is treated as hidden
            isHidden = True
        ElseIf dataState IsNot Nothing AndAlso dataState.Equals("hidden", StringComparison.OrdinalIgnoreCase) Then
            isHidden = True
        ElseIf dataShow IsNot Nothing AndAlso dataShow.Equals("false", StringComparison.OrdinalIgnoreCase) Then
            ' data-show="false" explicitly hides the element
            isHidden = True
        ElseIf disabled IsNot Nothing AndAlso (disabled.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse disabled.Equals("disabled", StringComparison.OrdinalIgnoreCase)) Then
            isHidden = True
        Else
            ' Check for classes that might indicate invisibility
            If classAttr IsNot Nothing AndAlso Not String.IsNullOrEmpty(classAttr) Then
                ' The class attribute is checked only when none of the attributes above matched.
                ' When a class attribute is present, the raw style attribute is not examined at
                ' all.
                isHidden = IsHiddenByCssClass(classAttr.ToLower())
            ElseIf styleAttr IsNot Nothing AndAlso Not String.IsNullOrEmpty(styleAttr) Then
                ' Check style attribute directly for both with and without quotes around values
                If styleAttr.ToLower().Contains("display:none") OrElse
               styleAttr.ToLower().Contains("display: none") OrElse
               styleAttr.ToLower().Contains("display : none") OrElse
               styleAttr.ToLower().Contains("display:'none'") OrElse
               styleAttr.ToLower().Contains("display: 'none'") OrElse
               styleAttr.ToLower().Contains("display : 'none'") OrElse
               styleAttr.ToLower().Contains("visibility:hidden") OrElse
               styleAttr.ToLower().Contains("visibility: hidden") OrElse
               styleAttr.ToLower().Contains("visibility : hidden") OrElse
               styleAttr.ToLower().Contains("visibility:'hidden'") OrElse
               styleAttr.ToLower().Contains("visibility: 'hidden'") OrElse
               styleAttr.ToLower().Contains("visibility : 'hidden'") Then
                    isHidden = True
                End If
            End If
        End If

        Return isHidden
    End Function

    ''' <summary>
    ''' CssStyleCollection returns parsed property values, so "none" and "hidden" are compared
    ''' without quotes or spacing variants.
    ''' </summary>
    Private Shared Function IsElementHiddenByStyle(styleCollection As CssStyleCollection) As Boolean
        ' Check specific properties that indicate hiding
        Dim displayValue = styleCollection("display")        ' Returns "none" without quotes
        Dim visibilityValue = styleCollection("visibility")  ' Returns "hidden" without quotes
        Dim opacityValue = styleCollection("opacity")

        ' Check for common hiding patterns in each property
        'display:none - NOT WITH ""display:'none'"" AS ITS ON SERVER SIDE
        If displayValue IsNot Nothing AndAlso
            displayValue.Equals("none", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        'visibility:hidden - NOT WITH ""visibility:'hidden'"" AS ITS ON SERVER SIDE
        If visibilityValue IsNot Nothing AndAlso
            visibilityValue.Equals("hidden", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        ' Fully transparent
        If opacityValue IsNot Nothing Then
            ' Only an opacity that is exactly "0" after trimming counts as hidden. Values like
            ' "0.0" or "0%" do not.
            If opacityValue.Trim() = "0" Then
                Return True
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Each pattern is a substring test on the whole lowercase class string, not a token match. For
    ''' example, "col-md-6 d-none" matches "d-none", and any class containing "disabled" also counts
    ''' as hidden.
    ''' </summary>
    Private Shared Function IsHiddenByCssClass(cssClassLower As String) As Boolean
        ' General hiding classes - classes where hidden className itself
        Dim hiddenClasses As String() = {"hide", "hidden", "display-none", "display:none", "visibility:hidden", "opacity-0", "opacity-zero"}
        ' Framework-specific patterns - classes where hidden classNames are already prefixed
        Dim hiddenPatterns As String() = {"d-none", "invisible", "visually-hidden"}
        Dim muiHiddenPatterns As String() = {"mui--display-none", "mui--hidden", "mui--invisible", "mat-hidden"}
        ' Additional hiding patterns you might find
        Dim otherHidePatterns As String() = {"mp-hide", "btn-dummy", "disabled"}

        ' Simple check for matches in class list
        For Each hiddenClass As String In hiddenClasses
            If cssClassLower.Contains(hiddenClass) Then
                Return True
            End If
        Next

        ' Check for Bootstrap/framework patterns
        For Each pattern As String In hiddenPatterns
            If cssClassLower.Contains(pattern) Then
                Return True
            End If
        Next

        For Each pattern As String In muiHiddenPatterns
            If cssClassLower.Contains(pattern) Then
                Return True
            End If
        Next

        ' Check other common hiding patterns
        For Each pattern As String In otherHidePatterns
            If cssClassLower.Contains(pattern) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Results are a String, Boolean or List(Of String), or Nothing when the control is hidden,
    ''' unsupported or has no selection.
    ''' </summary>
    Private Shared Function GetControlValue(ctrl As Control) As Object
        If Not IsControlVisible(ctrl) Then Return Nothing

        Dim value As Object = Nothing
        Try
            ' Select Case True takes the first matching case, so order matters. DropDownList and
            ' RadioButtonList come before ListControl, RadioButton before its base CheckBox, and
            ' HtmlInputCheckBox and HtmlInputRadioButton before HtmlInputControl.
            Select Case True
                Case TypeOf ctrl Is DropDownList
                    Dim ddl As DropDownList = CType(ctrl, DropDownList)
                    ' Single-select lists record the selected item's display Text, not its Value.
                    If ddl.Items IsNot Nothing AndAlso ddl.Items.Count > 0 AndAlso ddl.SelectedItem IsNot Nothing Then
                        value = ddl.SelectedItem.Text
                    Else
                        value = Nothing
                    End If
                Case TypeOf ctrl Is RadioButtonList
                    Dim rbl As RadioButtonList = CType(ctrl, RadioButtonList)
                    If rbl.Items IsNot Nothing AndAlso rbl.Items.Count > 0 AndAlso rbl.SelectedItem IsNot Nothing Then
                        value = rbl.SelectedItem.Text
                    Else
                        value = Nothing
                    End If
                ' Multi-select lists yield a List(Of String) of selected texts, which may be
                ' empty.
                Case TypeOf ctrl Is ListControl
                    ' For multi-select list controls (ListBox with Multiple mode, CheckBoxList, HtmlSelect with multiple)
                    Dim lstCtrl As ListControl = CType(ctrl, ListControl)

                    ' Check if it's a multi-select control
                    If TypeOf ctrl Is ListBox AndAlso CType(ctrl, ListBox).SelectionMode = ListSelectionMode.Multiple Then
                        value = GetSelectedValues(lstCtrl)
                    ElseIf TypeOf ctrl Is CheckBoxList Then
                        value = GetSelectedValues(lstCtrl)
                    ElseIf TypeOf ctrl Is HtmlSelect AndAlso CType(ctrl, HtmlSelect).Multiple Then
                        value = GetSelectedValues(lstCtrl)
                    Else
                        ' For single-select controls
                        If lstCtrl.Items IsNot Nothing AndAlso lstCtrl.Items.Count > 0 AndAlso lstCtrl.SelectedItem IsNot Nothing Then
                            value = lstCtrl.SelectedItem.Text
                        Else
                            value = Nothing
                        End If
                    End If
                Case TypeOf ctrl Is RadioButton
                    Dim rbtn As RadioButton = CType(ctrl, RadioButton)
                    value = rbtn.Checked
                Case TypeOf ctrl Is CheckBox
                    Dim chk As CheckBox = CType(ctrl, CheckBox)
                    value = chk.Checked
                ' The comma-joined text is split without trimming, so "A, B" yields "A" and " B".
                ' No selection gives an empty list, which is still recorded.
                Case TypeOf ctrl Is SelectableUserControl
                    Dim selectedText As String = CType(ctrl, SelectableUserControl).GetSelectedListItemTextCommaSeparated()
                    If Not String.IsNullOrEmpty(selectedText) Then
                        If selectedText.Contains(",") Then
                            value = New List(Of String)(selectedText.Split(","c))
                        Else
                            value = New List(Of String) From {selectedText}
                        End If
                    Else
                        value = New List(Of String)
                    End If
                Case TypeOf ctrl Is VirtualDropDownListControl
                    value = CType(ctrl, VirtualDropDownListControl).SelectedItem.Text
                ' ITextControl covers TextBox, Label and other text-bearing controls.
                Case TypeOf ctrl Is ITextControl
                    Dim textCtrl As ITextControl = CType(ctrl, ITextControl)
                    value = textCtrl.Text
                Case TypeOf ctrl Is ICheckBoxControl
                    value = CType(ctrl, ICheckBoxControl).Checked
                Case TypeOf ctrl Is HtmlInputCheckBox
                    value = CType(ctrl, HtmlInputCheckBox).Checked
                Case TypeOf ctrl Is HtmlInputRadioButton
                    value = CType(ctrl, HtmlInputRadioButton).Checked
                Case TypeOf ctrl Is HtmlInputControl
                    value = CType(ctrl, HtmlInputControl).Value
                Case TypeOf ctrl Is HtmlTextArea
                    value = CType(ctrl, HtmlTextArea).InnerText
                Case TypeOf ctrl Is Editor
                    value = CType(ctrl, Editor).Content
                Case Else
                    value = Nothing
            End Select

        Catch ex As NullReferenceException
            ' A NullReferenceException inside any case, for example a missing SelectedItem, makes
            ' the value Nothing, so GetControlValues leaves the control out.
            value = Nothing
        End Try

        ' Only string values from password-like controls get the fixed marker prefix. Booleans and
        ' lists are never prefixed.
        If value IsNot Nothing AndAlso TypeOf value Is String AndAlso IsSecuredControl(ctrl) Then
            value = String.Format("$S3E7C1U1R5E3D8{0}", value)
        End If

        Return value
    End Function

    ' Helper method to determine if a control contains sensitive data that should be masked
    Private Shared Function IsSecuredControl(control As Control) As Boolean
        ' TextBox and HtmlInputControl checks run first. The type-name test below applies to every
        ' control.
        If control Is Nothing Then
            Return False
        End If

        ' Check for TextBox with password mode
        Dim tbControl = TryCast(control, TextBox)
        ' A TextBox counts as secured if it is in password mode, has any non-empty data-password,
        ' data-secured or data-secure attribute, or has a type attribute equal to "password".
        If tbControl IsNot Nothing Then

            ' Check if it's a password textbox
            If tbControl.TextMode = TextBoxMode.Password Then
                Return True
            End If

            ' Check for data attributes that indicate this contains sensitive data
            Dim value As String = tbControl.Attributes("data-password")
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value) Then
                Return True
            End If
            value = tbControl.Attributes("data-secured")
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value) Then
                Return True
            End If
            value = tbControl.Attributes("data-secure")
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value) Then
                Return True
            End If

            ' Check for a type attribute set to "password"
            Dim typeValue As String = tbControl.Attributes("type")
            If typeValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(typeValue) AndAlso typeValue.Equals("password", StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If

        End If

        ' Check for HTML input with type="password"
        Dim inputControl = TryCast(control, HtmlInputControl)
        ' The same attribute rules apply to HTML inputs, plus their Type property.
        If inputControl IsNot Nothing Then
            If String.Equals(inputControl.Type, "password", StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If

            ' Check for data attributes that indicate this contains sensitive data
            Dim value As String = inputControl.Attributes("data-password")
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value) Then
                Return True
            End If
            value = inputControl.Attributes("data-secured")
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value) Then
                Return True
            End If
            value = inputControl.Attributes("data-secure")
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value) Then
                Return True
            End If

            ' Check for a type attribute set to "password"
            Dim typeValue As String = inputControl.Attributes("type")
            If typeValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(typeValue) AndAlso typeValue.Equals("password", StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If

        End If

        ' Check control type name for password-related keywords
        Dim controlId As String = control.GetType().Name
        If controlId.IndexOf("password", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The result holds the Text of each selected item in list order. It is an empty list, never
    ''' Nothing, when nothing is selected.
    ''' </summary>
    Private Shared Function GetSelectedValues(lstCtrl As ListControl) As List(Of String)
        Dim values As New List(Of String)

        If lstCtrl.Items IsNot Nothing AndAlso lstCtrl.Items.Count > 0 Then
            For Each itm As ListItem In lstCtrl.Items
                If itm.Selected Then values.Add(itm.Text)
            Next
        End If

        Return values
    End Function

End Class
