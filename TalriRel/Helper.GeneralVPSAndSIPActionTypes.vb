' Turns three action-type enums (VPS, general/DNS/domain and SIP group actions) into localized
' labels taken from the Content resources, and back again. Each method rebuilds its result on
' every call from Enum.GetValues, so nothing is cached or shared between calls. Every enum has
' three kinds of method. One builds ListItems pairing a label with the value's numeric text, one
' builds a plain list of labels, and one searches by label for a single ListItem. The
' label-to-value search only works if the label passed in matches one produced by the same Select
' Case mapping, so the mapping in each method group must stay identical.
Imports System.Web
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.O365.DataModels
Imports Content = Resources.Content

Partial Public Class Helper


    ''' <summary>
    ''' Builds one ListItem per VPSGroupActionTypes member, in the order Enum.GetValues returns
    ''' them, which is ascending by underlying value. Members with no Case keep their enum member
    ''' name as the label rather than an empty string.
    ''' </summary>
    Public Shared Function GetVPSGroupActionTypes() As List(Of ListItem)
        Dim ObjListToReturn As New List(Of ListItem)
        Dim ObjArray As Array = Nothing
        ' An enum with no members yields an empty array, and the method then returns an empty
        ' list.
        ObjArray = [Enum].GetValues(GetType(Constants.VPSGroupActionTypes))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            ' Each boxed enum value is converted to String as its numeric text, so CInt on the
            ' next line can turn it back into the integer that Enum.GetName expects.
            For Each ObjTypeString As String In ObjArray
                ' The default label is the member name, for example "CreateVM" if that member's
                ' value is 1 and ObjTypeString is "1"; the Select Case below replaces it with the
                ' resource text when a Case matches.
                Dim ObjTextString As String = [Enum].GetName(GetType(Constants.VPSGroupActionTypes), CInt(ObjTypeString))
                ' The string is compared with each enum constant numerically, so "1" matches a
                ' member whose value is 1.
                Select Case ObjTypeString.ToString
                    Case Constants.VPSGroupActionTypes.DoNothing
                        ObjTextString = Content.ActionTypes057
                    Case Constants.VPSGroupActionTypes.CreateVM
                        ObjTextString = Content.strCreateVM
                    Case Constants.VPSGroupActionTypes.DeleteVM
                        ObjTextString = Content.strDeleteVM
                    Case Constants.VPSGroupActionTypes.AddAdditionalDisk
                        ObjTextString = Content.strAddAditionalDisk
                    Case Constants.VPSGroupActionTypes.SetVMServerMapping
                        ObjTextString = Content.SetVMServerMapping
                    ' Unlisted members fall through with the member-name label set above, so a new
                    ' enum member appears under its raw name until a Case is added here.
                    Case Else
                End Select
                ' The ListItem text is the display label and its value is the numeric text, which
                ' is what a caller reads back as the action type.
                ObjListToReturn.Add(New ListItem(ObjTextString, ObjTypeString))
            Next
        End If
        Return ObjListToReturn
    End Function
    ''' <summary>
    ''' Finds the VPS action whose label equals ItemTextP and returns it as a ListItem of label and
    ''' numeric text. It uses the same mapping as GetVPSGroupActionTypes, so labels from that list
    ''' round-trip here.
    ''' </summary>
    Public Shared Function GetVPSGroupActionTypesItemDetail(ByVal ItemTextP As Object) As ListItem
        Dim ObjListToReturn As New ListItem
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.VPSGroupActionTypes))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                Dim ObjTextString As String = [Enum].GetName(GetType(Constants.VPSGroupActionTypes), CInt(ObjTypeString))
                Select Case ObjTypeString.ToString
                    Case Constants.VPSGroupActionTypes.DoNothing
                        ObjTextString = Content.ActionTypes057
                    Case Constants.VPSGroupActionTypes.CreateVM
                        ObjTextString = Content.strCreateVM
                    Case Constants.VPSGroupActionTypes.DeleteVM
                        ObjTextString = Content.strDeleteVM
                    Case Constants.VPSGroupActionTypes.AddAdditionalDisk
                        ObjTextString = Content.strAddAditionalDisk
                    Case Constants.VPSGroupActionTypes.SetVMServerMapping
                        ObjTextString = Content.SetVMServerMapping
                    Case Else
                End Select
                ' ItemTextP is an Object, so this comparison converts it at run time; the first
                ' member whose label matches wins, so two members sharing a label resolve to the
                ' lower value.
                If ObjTextString = ItemTextP Then
                    ObjListToReturn = New ListItem(ObjTextString, ObjTypeString)
                    Exit For
                End If
            Next
        End If
        ' When nothing matches, the result is the blank ListItem created at the start rather than
        ' Nothing, so callers must check its Value instead of testing for Nothing.
        Return ObjListToReturn
    End Function
    ''' <summary>
    ''' Builds one ListItem per GeneralGroupActionType member, covering redirect-rule, DNS and
    ''' domain actions. Unlike the VPS version, a member without a Case gets an empty label but is
    ''' still added to the list.
    ''' </summary>
    Public Shared Function GetGeneralGroupActionTypes() As List(Of ListItem)
        Dim ObjListToReturn As New List(Of ListItem)
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.GeneralGroupActionType))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                ' An empty default means unmapped members produce items with empty text and only a
                ' numeric value.
                Dim ObjTextString As String = ""
                Select Case ObjTypeString.ToString
                    Case Constants.GeneralGroupActionType.RedirectRuleAdd
                        ObjTextString = Content.strRedirectRuleAdd
                    Case Constants.GeneralGroupActionType.RedirectRuleRemove
                        ObjTextString = Content.strRedirectRuleRemove
                    Case Constants.GeneralGroupActionType.RedirectRuleEdit
                        ObjTextString = Content.strRedirectRuleEdit
                    Case Constants.GeneralGroupActionType.ApplyDNSTemplate
                        ObjTextString = Content.strApplyDNSTemplate
                    Case Constants.GeneralGroupActionType.DeleteDNSTemplate
                        ObjTextString = Content.strDeleteDNSTemplate
                    Case Constants.GeneralGroupActionType.BulkDNSAdd
                        ObjTextString = Content.strBulkDNSAdd
                    Case Constants.GeneralGroupActionType.BulkDNSDelete
                        ObjTextString = Content.strBulkDNSDelete
                    Case Constants.GeneralGroupActionType.BulkDNSEdit
                        ObjTextString = Content.strBulkDNSEdit
                    Case Constants.GeneralGroupActionType.BulkDNSZoneDelete
                        ObjTextString = Content.strBulkDNSZonesDelete
                    Case Constants.GeneralGroupActionType.SyncDNSZone
                        ObjTextString = Content.SyncDNSZone
                    Case Constants.GeneralGroupActionType.ResetDNSZone
                        ObjTextString = Content.ResetDNSZone
                        ' Domain Actions
                    Case Constants.GeneralGroupActionType.ChangeDomainContacts
                        ObjTextString = Content.ChangeDomainContacts
                    Case Constants.GeneralGroupActionType.ChangeDomainNameServers
                        ObjTextString = Content.ChangeDomainNameServers
                    Case Constants.GeneralGroupActionType.EnableDomainTransferLock
                        ObjTextString = Content.EnableDomainTransferLock
                    Case Constants.GeneralGroupActionType.DisableDomainTransferLock
                        ObjTextString = Content.DisableDomainTransferLock
                    Case Else
                End Select
                ' No filtering happens here, so every enum member, mapped or not, produces one
                ' item.
                ObjListToReturn.Add(New ListItem(ObjTextString, ObjTypeString))
            Next
        End If
        Return ObjListToReturn
    End Function



    ''' <summary>
    ''' Returns only the labels for GeneralGroupActionType members, skipping any member whose label
    ''' is empty or reads "none". Members without a Case therefore never appear, because their label
    ''' stays empty.
    ''' </summary>
    Public Shared Function GetGeneralGroupActionTypeslstOfString() As List(Of String)
        Dim ObjListToReturn As New List(Of String)
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.GeneralGroupActionType))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                Dim ObjTextString As String = ""
                Select Case ObjTypeString.ToString
                    Case Constants.GeneralGroupActionType.RedirectRuleAdd
                        ObjTextString = Content.strRedirectRuleAdd
                    Case Constants.GeneralGroupActionType.RedirectRuleRemove
                        ObjTextString = Content.strRedirectRuleRemove
                    Case Constants.GeneralGroupActionType.RedirectRuleEdit
                        ObjTextString = Content.strRedirectRuleEdit
                    Case Constants.GeneralGroupActionType.ApplyDNSTemplate
                        ObjTextString = Content.strApplyDNSTemplate
                    Case Constants.GeneralGroupActionType.DeleteDNSTemplate
                        ObjTextString = Content.strDeleteDNSTemplate
                    Case Constants.GeneralGroupActionType.BulkDNSAdd
                        ObjTextString = Content.strBulkDNSAdd
                    Case Constants.GeneralGroupActionType.BulkDNSDelete
                        ObjTextString = Content.strBulkDNSDelete
                    Case Constants.GeneralGroupActionType.BulkDNSEdit
                        ObjTextString = Content.strBulkDNSEdit
                    Case Constants.GeneralGroupActionType.BulkDNSZoneDelete
                        ObjTextString = Content.strBulkDNSZonesDelete
                    Case Constants.GeneralGroupActionType.SyncDNSZone
                        ObjTextString = Content.SyncDNSZone
                    Case Constants.GeneralGroupActionType.ResetDNSZone
                        ObjTextString = Content.ResetDNSZone
                        ' Domain Actions
                    Case Constants.GeneralGroupActionType.ChangeDomainContacts
                        ObjTextString = Content.ChangeDomainContacts
                    Case Constants.GeneralGroupActionType.ChangeDomainNameServers
                        ObjTextString = Content.ChangeDomainNameServers
                    Case Constants.GeneralGroupActionType.EnableDomainTransferLock
                        ObjTextString = Content.EnableDomainTransferLock
                    Case Constants.GeneralGroupActionType.DisableDomainTransferLock
                        ObjTextString = Content.DisableDomainTransferLock
                    Case Else
                End Select
                ' The "none" test ignores case, so a resource label of "None" or "NONE" is dropped
                ' as well; the order of surviving labels still follows the enum's values.
                If ObjTextString <> "" AndAlso ObjTextString.ToLower() <> "none" Then
                    ObjListToReturn.Add(ObjTextString)
                End If
            Next
        End If
        Return ObjListToReturn
    End Function
    ''' <summary>
    ''' Looks up a general action by its label, using the same mapping as GetGeneralGroupActionTypes
    ''' and GetGeneralGroupActionTypeslstOfString. It returns the first matching member as a
    ''' ListItem of label and numeric text, or a blank ListItem when nothing matches.
    ''' </summary>
    Public Shared Function GetGeneralGroupActionTypesItemDetail(ByVal ItemTextP As String) As ListItem
        Dim ObjListToReturn As New ListItem
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.GeneralGroupActionType))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                Dim ObjTextString As String = ""
                Select Case ObjTypeString.ToString
                    Case Constants.GeneralGroupActionType.RedirectRuleAdd
                        ObjTextString = Content.strRedirectRuleAdd
                    Case Constants.GeneralGroupActionType.RedirectRuleRemove
                        ObjTextString = Content.strRedirectRuleRemove
                    Case Constants.GeneralGroupActionType.RedirectRuleEdit
                        ObjTextString = Content.strRedirectRuleEdit
                    Case Constants.GeneralGroupActionType.ApplyDNSTemplate
                        ObjTextString = Content.strApplyDNSTemplate
                    Case Constants.GeneralGroupActionType.DeleteDNSTemplate
                        ObjTextString = Content.strDeleteDNSTemplate
                    Case Constants.GeneralGroupActionType.BulkDNSAdd
                        ObjTextString = Content.strBulkDNSAdd
                    Case Constants.GeneralGroupActionType.BulkDNSDelete
                        ObjTextString = Content.strBulkDNSDelete
                    ' The Case order differs from the sibling methods, but Select Case picks by
                    ' value, so the resulting labels are the same.
                    Case Constants.GeneralGroupActionType.SyncDNSZone
                        ObjTextString = Content.SyncDNSZone
                    Case Constants.GeneralGroupActionType.BulkDNSEdit
                        ObjTextString = Content.strBulkDNSEdit
                    Case Constants.GeneralGroupActionType.BulkDNSZoneDelete
                        ObjTextString = Content.strBulkDNSZonesDelete
                    Case Constants.GeneralGroupActionType.ResetDNSZone
                        ObjTextString = Content.ResetDNSZone
                        ' Domain Actions
                    Case Constants.GeneralGroupActionType.ChangeDomainContacts
                        ObjTextString = Content.ChangeDomainContacts
                    Case Constants.GeneralGroupActionType.ChangeDomainNameServers
                        ObjTextString = Content.ChangeDomainNameServers
                    Case Constants.GeneralGroupActionType.EnableDomainTransferLock
                        ObjTextString = Content.EnableDomainTransferLock
                    Case Constants.GeneralGroupActionType.DisableDomainTransferLock
                        ObjTextString = Content.DisableDomainTransferLock
                    Case Else
                End Select
                ' Passing an empty string matches the first member that has no Case, because
                ' unmapped members keep the empty default label.
                If ObjTextString = ItemTextP Then
                    ObjListToReturn = New ListItem(ObjTextString, ObjTypeString)
                    Exit For
                End If
            Next
        End If
        Return ObjListToReturn
    End Function

    ''' <summary>
    ''' Builds one ListItem per SIPGroupActionTypes member, for number and configuration actions. As
    ''' with the general list, unmapped members get an empty label but are still included, with
    ''' their numeric text as the value.
    ''' </summary>
    Public Shared Function GetSIPGroupActionTypes() As List(Of ListItem)
        Dim ObjListToReturn As New List(Of ListItem)
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.SIPGroupActionTypes))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                Dim ObjTextString As String = ""
                Select Case ObjTypeString.ToString
                    Case Constants.SIPGroupActionTypes.AddUserNumber
                        ObjTextString = Content.strAddUserNumber
                    Case Constants.SIPGroupActionTypes.EditUserNumber
                        ObjTextString = Content.strEditUserNumber
                    Case Constants.SIPGroupActionTypes.ReleaseUserNumber
                        ObjTextString = Content.strReleaseUserNumber
                    Case Constants.SIPGroupActionTypes.AddResourceNumber
                        ObjTextString = Content.strAddResourceNumber
                    Case Constants.SIPGroupActionTypes.EditResourceNumber
                        ObjTextString = Content.strEditResourceNumber
                    Case Constants.SIPGroupActionTypes.ReleaseResourceNumber
                        ObjTextString = Content.strReleaseResourceNumber
                    Case Constants.SIPGroupActionTypes.UpdateCallRatePlan  'CallMangerRatePlan Update()
                        ObjTextString = Content.strCallRatePlanUpdate
                    Case Constants.SIPGroupActionTypes.RemoveConfiguration
                        ObjTextString = Content.strRemoveConfiguration
                    Case Else
                End Select
                ' Every member is added, so the list has exactly as many items as the enum has
                ' values.
                ObjListToReturn.Add(New ListItem(ObjTextString, ObjTypeString))
            Next
        End If
        Return ObjListToReturn
    End Function
    ''' <summary>
    ''' Returns SIP action labels, filtering out empty and "none" labels. Its default label is not
    ''' empty, so unmapped members are handled differently from the general variant.
    ''' </summary>
    Public Shared Function GetSIPGroupActionTypeslstOfString() As List(Of String)
        Dim ObjListToReturn As New List(Of String)
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.SIPGroupActionTypes))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                ' The label starts as the numeric text, for example "7" for a member valued 7 with
                ' no Case. That label passes the filter below, so unmapped SIP members show up as
                ' bare digits.
                Dim ObjTextString As String = ObjTypeString.ToString
                Select Case ObjTypeString.ToString
                    Case Constants.SIPGroupActionTypes.AddUserNumber
                        ObjTextString = Content.strAddUserNumber
                    Case Constants.SIPGroupActionTypes.EditUserNumber
                        ObjTextString = Content.strEditUserNumber
                    Case Constants.SIPGroupActionTypes.ReleaseUserNumber
                        ObjTextString = Content.strReleaseUserNumber
                    Case Constants.SIPGroupActionTypes.AddResourceNumber
                        ObjTextString = Content.strAddResourceNumber
                    Case Constants.SIPGroupActionTypes.EditResourceNumber
                        ObjTextString = Content.strEditResourceNumber
                    Case Constants.SIPGroupActionTypes.ReleaseResourceNumber
                        ObjTextString = Content.strReleaseResourceNumber
                    Case Constants.SIPGroupActionTypes.UpdateCallRatePlan  'CallMangerRatePlan Update()
                        ObjTextString = Content.strCallRatePlanUpdate
                    Case Constants.SIPGroupActionTypes.RemoveConfiguration
                        ObjTextString = Content.strRemoveConfiguration
                    Case Else
                End Select
                ' Only a label that is empty or reads "none" in any case is skipped; with the
                ' numeric default, that can only come from a resource string.
                If ObjTextString <> "" AndAlso ObjTextString.ToLower() <> "none" Then
                    ObjListToReturn.Add(ObjTextString)
                End If
            Next
        End If
        Return ObjListToReturn
    End Function

    ''' <summary>
    ''' Returns VPS action labels without filtering, so DoNothing's label and the member names of
    ''' unmapped members are all included, one per enum value.
    ''' </summary>
    Public Shared Function GetVPSGroupActionTypeslstOfString() As List(Of String)
        Dim ObjListToReturn As New List(Of String)
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.VPSGroupActionTypes))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                Dim ObjTextString As String = [Enum].GetName(GetType(Constants.VPSGroupActionTypes), CInt(ObjTypeString))
                Select Case ObjTypeString.ToString
                    Case Constants.VPSGroupActionTypes.DoNothing
                        ObjTextString = Content.ActionTypes057
                    Case Constants.VPSGroupActionTypes.CreateVM
                        ObjTextString = Content.strCreateVM
                    Case Constants.VPSGroupActionTypes.DeleteVM
                        ObjTextString = Content.strDeleteVM
                    Case Constants.VPSGroupActionTypes.AddAdditionalDisk
                        ObjTextString = Content.strAddAditionalDisk
                    Case Constants.VPSGroupActionTypes.SetVMServerMapping
                        ObjTextString = Content.SetVMServerMapping
                    Case Else
                End Select
                ' Unlike the general and SIP label lists, no empty or "none" check is applied
                ' here.
                ObjListToReturn.Add(ObjTextString)
            Next
        End If
        Return ObjListToReturn
    End Function
    ''' <summary>
    ''' Finds the SIP action whose label equals ItemTextP, using the same mapping as
    ''' GetSIPGroupActionTypes. Its empty default label means an empty ItemTextP returns the first
    ''' unmapped member.
    ''' </summary>
    Public Shared Function GetSIPGroupActionTypesItemDetail(ByVal ItemTextP As String) As ListItem
        Dim ObjListToReturn As New ListItem
        Dim ObjArray As Array = Nothing
        ObjArray = [Enum].GetValues(GetType(Constants.SIPGroupActionTypes))
        If Not ObjArray Is Nothing AndAlso ObjArray.Length > 0 Then
            For Each ObjTypeString As String In ObjArray
                Dim ObjTextString As String = ""
                Select Case ObjTypeString.ToString
                    Case Constants.SIPGroupActionTypes.AddUserNumber
                        ObjTextString = Content.strAddUserNumber
                    Case Constants.SIPGroupActionTypes.EditUserNumber
                        ObjTextString = Content.strEditUserNumber
                    Case Constants.SIPGroupActionTypes.ReleaseUserNumber
                        ObjTextString = Content.strReleaseUserNumber
                    Case Constants.SIPGroupActionTypes.AddResourceNumber
                        ObjTextString = Content.strAddResourceNumber
                    Case Constants.SIPGroupActionTypes.EditResourceNumber
                        ObjTextString = Content.strEditResourceNumber
                    Case Constants.SIPGroupActionTypes.ReleaseResourceNumber
                        ObjTextString = Content.strReleaseResourceNumber
                    Case Constants.SIPGroupActionTypes.UpdateCallRatePlan  'CallMangerRatePlan Update()
                        ObjTextString = Content.strCallRatePlanUpdate
                    Case Constants.SIPGroupActionTypes.RemoveConfiguration
                        ObjTextString = Content.strRemoveConfiguration
                    Case Else
                End Select
                ' The search stops at the first match, so duplicate labels always resolve to the
                ' member with the lower value.
                If ObjTextString = ItemTextP Then
                    ObjListToReturn = New ListItem(ObjTextString, ObjTypeString)
                    Exit For
                End If
            Next
        End If
        ' A blank ListItem, whose Text and Value are empty, signals that no SIP action has this
        ' label.
        Return ObjListToReturn
    End Function


End Class
