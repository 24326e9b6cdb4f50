' Builds items for ASP.NET list controls that offer the group action types of three areas:
' Exchange, SharePoint and Lync. Each item pairs a display label with the action's numeric value.
' Each of the three shared functions walks every value of its own enum in Constants and turns each
' value into its numeric string. It then matches that number in a Select Case to pick a label from
' Resources.Content and adds one ListItem per value. The Exchange and SharePoint versions fall
' back to the enum member name when no label is listed, while the Lync version leaves such items
' with empty text. None of the functions keeps state, and each call returns a newly built list.
Imports System
Imports System.Collections.Generic
Imports System.Security.Cryptography.X509Certificates
Imports RendaVik.TalriRel.DataModels
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports RendaVik.TalriRel.DBCore
Imports DataModels = RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.BusinessObjects
Imports obout_Editor
Imports System.Web.HttpContext
Imports BO = RendaVik.TalriRel.BusinessObjects
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.Utility

Partial Public Class Helper

    ''' <summary>
    ''' Returns one ListItem per ExchangeGroupActionType value, with a localized label as text and
    ''' the value's number as the item value, so a list control bound to it posts back the number
    ''' rather than the member name.
    ''' </summary>
    Public Shared Function GetExchangeGroupActionTypes() As List(Of WebControls.ListItem)
        Dim acts As New List(Of WebControls.ListItem)
        ' Enum.GetValues returns the values sorted by their underlying numbers, not in declaration
        ' order, so the items appear in ascending numeric order whatever order the enum members
        ' are written in.
        Dim values As Array = [Enum].GetValues(GetType(Constants.ExchangeGroupActionType))
        ' GetValues returns an array even for an enum with no members, so the empty case ends here
        ' and the caller gets an empty list rather than Nothing.
        If values IsNot Nothing AndAlso values.Length > 0 Then
            ' Converting an enum value to String in Visual Basic yields its underlying number, not
            ' its member name, so a member whose value is 12 arrives here as "12". This conversion
            ' from the untyped array only compiles with Option Strict off.
            For Each s As String In values
                Dim name As String = ""
                ' Each Case compares the numeric string s with an enum constant, so Visual Basic
                ' compares them as numbers. "12" therefore matches the member whose value is 12.
                ' If two members ever share a value, the first matching Case supplies the label
                ' for both items.
                Select Case s
                    Case Constants.ExchangeGroupActionType.MoveToOu
                        name = Resources.Content.ActionTypes012
                    Case Constants.ExchangeGroupActionType.AddAccessRight
                        name = Resources.Content.ActionTypes010
                    Case Constants.ExchangeGroupActionType.RemoveAccessRight
                        name = Resources.Content.ActionTypes014
                    Case Constants.ExchangeGroupActionType.UpdateMail
                        name = Resources.Content.ActionTypes015
                    Case Constants.ExchangeGroupActionType.SetFullAccess
                        name = Resources.Content.DGN1110356
                    Case Constants.ExchangeGroupActionType.SetReadAccess
                        name = Resources.Content.ActionTypes016
                    Case Constants.ExchangeGroupActionType.SetSendAsAccess
                        name = Resources.Content.ActionTypes017
                    Case Constants.ExchangeGroupActionType.SetReadNoMailAccess
                        name = Resources.Content.DGN1110533
                    Case Constants.ExchangeGroupActionType.RemoveFullAccess
                        name = Resources.Content.ActionTypes018
                    Case Constants.ExchangeGroupActionType.RemoveReadAccess
                        name = Resources.Content.ActionTypes019
                    Case Constants.ExchangeGroupActionType.RemoveSendAsAccess
                        name = Resources.Content.ActionTypes020
                    Case Constants.ExchangeGroupActionType.RemoveReadNoMailAccess
                        name = Resources.Content.ActionTypes021
                    Case Constants.ExchangeGroupActionType.RemoveAllAccess
                        name = Resources.Content.ActionTypes022
                    Case Constants.ExchangeGroupActionType.UpdateDisplayName
                        name = Resources.Content.ActionTypes023
                    Case Constants.ExchangeGroupActionType.UpdateMailFolderPermission
                        name = Resources.Content.DGN1110540
                    Case Constants.ExchangeGroupActionType.UpdateCalendarFolderPermission
                        name = Resources.Content.ActionTypes024
                    Case Constants.ExchangeGroupActionType.UpdateSMTPAddress
                        name = Resources.Content.ActionTypes025
                    Case Constants.ExchangeGroupActionType.DeleteContactList
                        name = Resources.Content.Exch0901
                    Case Constants.ExchangeGroupActionType.DeleteEvents
                        name = Resources.Content.Exch0902
                    Case Constants.ExchangeGroupActionType.UpdateMailboxQuotas
                        name = Resources.Content.ActionTypes026
                    Case Constants.ExchangeGroupActionType.UpdateMailboxIssueWarningQuota
                        name = Resources.Content.ActionTypes027
                    Case Constants.ExchangeGroupActionType.UpdateProhibitSendQuota
                        name = Resources.Content.ActionTypes028
                    Case Constants.ExchangeGroupActionType.UpdateProhibitSendReceiveQuota
                        name = Resources.Content.ActionTypes029
                    Case Constants.ExchangeGroupActionType.SetPrimarySMTP
                        name = Resources.Content.ActionTypes030
                    Case Constants.ExchangeGroupActionType.Export
                        name = Resources.Content.ActionTypes031
                    Case Constants.ExchangeGroupActionType.ChangePassword
                        name = Resources.Content.ActionTypes032
                    ' ChangePasswordAllUsers has no label of its own here, so it falls through to
                    ' Case Else and shows its member name, which keeps the two items distinct.
                    Case Constants.ExchangeGroupActionType.ClearMFA
                        name = Resources.Content.ActionTypes033
                    Case Constants.ExchangeGroupActionType.ResetMFAPrompt
                        name = Resources.Content.ActionTypes034
                    Case Constants.ExchangeGroupActionType.RevokeSessions
                        name = Resources.Content.ActionTypes035
                    Case Constants.ExchangeGroupActionType.GenerateResetPasswordUrl
                        name = Resources.Content.ActionTypes059
                    Case Constants.ExchangeGroupActionType.MoveToAzureGroup
                        name = Resources.Content.ActionTypes036
                    Case Constants.ExchangeGroupActionType.RemoveFromAzureGroup
                        name = Resources.Content.ActionTypes037
                    Case Constants.ExchangeGroupActionType.RemoveFromAzureGroupChangePassword
                        name = Resources.Content.ActionTypes038
                    Case Constants.ExchangeGroupActionType.DeleteOneDrive
                        name = Resources.Content.ActionTypes039
                    Case Constants.ExchangeGroupActionType.AssignLicense
                        name = Resources.Content.ActionTypes040
                    Case Constants.ExchangeGroupActionType.UpdateLicense
                        name = Resources.Content.ActionTypes041
                    Case Constants.ExchangeGroupActionType.RemoveLicense
                        name = Resources.Content.ActionTypes042
                    Case Constants.ExchangeGroupActionType.Update365UserSetting
                        name = Resources.Content.String575
                    Case Constants.ExchangeGroupActionType.AddToAzureADRoles
                        name = Resources.Content.ActionTypes043
                    ' As above, ChangePasswordBlockSignIn falls through to Case Else and shows its
                    ' member name.
                    Case Constants.ExchangeGroupActionType.BlockSignIn
                        name = Resources.Content.ActionTypes044
                    Case Constants.ExchangeGroupActionType.UnBlockSignIn
                        name = Resources.Content.ActionTypes045
                    Case Constants.ExchangeGroupActionType.AddMail
                        name = Resources.Content.ActionTypes046
                    Case Constants.ExchangeGroupActionType.AddProxyAddress
                        name = Resources.Content.ActionTypes047
                    Case Constants.ExchangeGroupActionType.PerformInsightAction
                        name = Resources.Content.ActionTypes048
                    Case Constants.ExchangeGroupActionType.DisableJournaling
                        name = Resources.Content.strDisableJournaling
                    Case Constants.ExchangeGroupActionType.UpdateJournaling
                        name = Resources.Content.strEnableUpdateJournaling
                    Case Constants.ExchangeGroupActionType.EnableInPlaceHoldForMBox
                        name = Resources.Content.enableInPlaceHoldMBox
                    Case Constants.ExchangeGroupActionType.DisableInPlaceHoldForMBox
                        name = Resources.Content.disableInPlaceHoldMBox
                    Case Constants.ExchangeGroupActionType.ExportMBoxPST
                        name = Resources.Content.MailBox_ExportPST
                    Case Constants.ExchangeGroupActionType.ImportMBoxPST
                        name = Resources.Content.Mailbox_ImportPST
                    Case Constants.ExchangeGroupActionType.EnableMBAudit
                        name = Resources.Content.MailBox_Enable_Audit
                    Case Constants.ExchangeGroupActionType.DisableMBAudit
                        name = Resources.Content.MailBox_Disable_Audit
                    Case Constants.ExchangeGroupActionType.UpdateDistributionListMember
                        name = Resources.Content.Distribution_List_Update
                    Case Constants.ExchangeGroupActionType.RemoveDLMailContact
                        name = Resources.Content.Distribution_List_Remove_Mail_Contact
                    Case Constants.ExchangeGroupActionType.RemoveDLDistributionList
                        name = Resources.Content.Distribution_List_Remove_Distribution_List
                    Case Constants.ExchangeGroupActionType.AddMBSendOnBehalf
                        name = Resources.Content.Distribution_List_Add_Send_On_Behalf
                    Case Constants.ExchangeGroupActionType.RemoveMBSendOnBehalf
                        name = Resources.Content.Distribution_List_Remove_Send_On_Behalf
                    Case Constants.ExchangeGroupActionType.RestoreSoftDeletedMB
                        name = Resources.Content.RestoreSoftDeletedMB
                    Case Constants.ExchangeGroupActionType.MoveToSoftDeleteMB
                        name = Resources.Content.Mailbox_Soft_Delete
                    Case Constants.ExchangeGroupActionType.ImportMBxForMBkp
                        name = Resources.Content.ConnectMailbox
                    Case Constants.ExchangeGroupActionType.ImportDistributionListSettings
                        name = Resources.Content.StrDistListImportSettings
                    Case Constants.ExchangeGroupActionType.ImportMailBoxSettings
                        name = Resources.Content.StrMbxImportSettings
                    Case Constants.ExchangeGroupActionType.ImportMailContactSettings
                        name = Resources.Content.StrMailContactImportSettings
                    Case Constants.ExchangeGroupActionType.UpdateMailContact
                        name = Resources.Content.StrMailContactUpdate
                    Case Constants.ExchangeGroupActionType.ConvertMBoxType
                        name = Resources.Content.ConvertMailboxType
                    Case Constants.ExchangeGroupActionType.EnableLitigationHoldForMBox
                        ' This label and the one below are built from two resource strings, with
                        ' the second placed in parentheses after the first, so each part is
                        ' translated on its own.
                        name = Resources.Content.USM0163 + " (" + Resources.Content.DGN1110339 + ")"
                    Case Constants.ExchangeGroupActionType.ImportMBoxesFromBackend
                        name = Resources.Content.ImportMailboxesFromBackend + " (" + Resources.Content.DGN1110357 + ")"
                    Case Constants.ExchangeGroupActionType.SetOWAMailboxPolicy
                        name = Resources.Content.MailBox_Set_OWAMailboxPolicy
                    Case Constants.ExchangeGroupActionType.SetPrimaryDomain
                        name = Resources.Content.SetPrimaryDomain
                    ' Any value without a Case above gets its raw member name as text.
                    ' Convert.ToInt32 turns the numeric string back into the number GetName needs,
                    ' so "12" becomes the name of the member whose value is 12. If several members
                    ' share that number, GetName returns only one of their names.
                    Case Else
                        name = [Enum].GetName(GetType(Constants.ExchangeGroupActionType), Convert.ToInt32(s))
                End Select
                ' The item value is the numeric string itself. Code that reads the selection must
                ' convert it back to an integer, or parse it as the enum, before comparing it with
                ' ExchangeGroupActionType members.
                acts.Add(New WebControls.ListItem(name, s))
            Next
        End If
        ' A new list is built on every call, so callers can add, remove or reorder items without
        ' affecting other callers. The labels are read again each time from Resources.Content.
        Return acts
    End Function

    ''' <summary>
    ''' Returns one ListItem per SharePointGroupActionTypes value, built the same way as the
    ''' Exchange list. The text is a label from Resources.Content, and the value is the action's
    ''' number as a string.
    ''' </summary>
    Public Shared Function GetSharepointGroupActionTypes() As List(Of WebControls.ListItem)
        Dim acts As New List(Of WebControls.ListItem)
        Dim values As Array = [Enum].GetValues(GetType(Constants.SharePointGroupActionTypes))
        If values IsNot Nothing AndAlso values.Length > 0 Then
            ' As in the Exchange list, each enum value arrives as its numeric string, which is
            ' what the Case comparisons and the fallback below rely on.
            For Each s As String In values
                Dim name As String = ""
                Select Case s
                    Case Constants.SharePointGroupActionTypes.MoveToOu
                        name = Resources.Content.ActionTypes001
                    Case Constants.SharePointGroupActionTypes.AddMember
                        name = Resources.Content.ActionTypes049
                    Case Constants.SharePointGroupActionTypes.RemoveMember
                        name = Resources.Content.FAM00174
                    Case Constants.SharePointGroupActionTypes.RenameList
                        name = Resources.Content.ActionTypes050
                    Case Constants.SharePointGroupActionTypes.DeleteList
                        name = Resources.Content.ActionTypes005
                    Case Else
                        ' An unlabelled member shows its name with every underscore replaced by a
                        ' space, so a member named Rename_Site would read "Rename Site". The item
                        ' value stays the plain number either way.
                        name = [Enum].GetName(GetType(Constants.SharePointGroupActionTypes), Convert.ToInt32(s)).Replace("_", " ")
                End Select
                ' The value stored is the numeric string, so a selection posts back the
                ' SharePointGroupActionTypes number, not the readable text.
                acts.Add(New WebControls.ListItem(name, s))
            Next
        End If
        ' With an enum that has no members, the loop never runs and an empty list is returned.
        Return acts
    End Function

    ''' <summary>
    ''' Returns one ListItem per LyncGroupActionType value, with a label from Resources.Content as
    ''' text and the action's number as the value. Values come back in ascending numeric order, as
    ''' in the other two lists.
    ''' </summary>
    Public Shared Function GetLyncGroupActionTypes() As List(Of WebControls.ListItem)
        Dim acts As New List(Of WebControls.ListItem)
        Dim values As Array = [Enum].GetValues(GetType(Constants.LyncGroupActionType))
        If values IsNot Nothing AndAlso values.Length > 0 Then
            ' The enum value is turned into its numeric string here, the same conversion the other
            ' two functions depend on.
            For Each s As String In values
                Dim name As String = ""
                ' This Select Case has no Case Else, so name keeps its starting empty string for
                ' any member not listed below. Such a member still gets an item, with blank text
                ' but its number as the value.
                Select Case s
                    Case Constants.LyncGroupActionType.MoveToOU
                        name = Resources.Content.ActionTypes001
                    Case Constants.LyncGroupActionType.AddMember
                        name = Resources.Content.ActionTypes049
                    Case Constants.LyncGroupActionType.RemoveMember
                        name = Resources.Content.ActionTypes003
                    Case Constants.LyncGroupActionType.UpdateName
                        name = Resources.Content.ActionTypes004
                    Case Constants.LyncGroupActionType.Delete
                        name = Resources.Content.ActionTypes005
                    Case Constants.LyncGroupActionType.OptOutConventionEnabled
                        name = Resources.Content.ActionTypes051
                    Case Constants.LyncGroupActionType.AssignGovPlan
                        name = Resources.Content.ActionTypes007
                    Case Constants.LyncGroupActionType.Enable
                        name = Resources.Content.ActionTypes052
                    Case Constants.LyncGroupActionType.Disable
                        name = Resources.Content.ActionTypes053
                    Case Constants.LyncGroupActionType.FederationEnabled
                        name = Resources.Content.ActionTypes054
                    Case Constants.LyncGroupActionType.AllowOutsideAccessWithoutTEFAT
                        name = Resources.Content.ActionTypes055
                    Case Constants.LyncGroupActionType.AllowOutsideAccessWithTEFAT
                        name = Resources.Content.ActionTypes056
                    Case Constants.LyncGroupActionType.RevokeGovPlan
                        name = Resources.Content.ActionTypes043
                    Case Constants.LyncGroupActionType.SetSharedNumberAsPrimary
                        name = Resources.Content.ActionTypes058
                    Case Constants.LyncGroupActionType.RemoveSharedNumber
                        name = Resources.Content.ActionTypes060
                    Case Constants.LyncGroupActionType.ChangeSharedNumberLocation
                        name = Resources.Content.ActionTypes062
                End Select
                ' One item is added for every enum value, whether or not a label was found, so the
                ' list always has as many entries as GetValues returned.
                acts.Add(New WebControls.ListItem(name, s))
            Next
        End If
        ' Like the other two functions, this returns a fresh list built from the labels in force
        ' at the time of the call.
        Return acts
    End Function

End Class
