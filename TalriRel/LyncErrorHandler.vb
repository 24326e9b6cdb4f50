' Turns raw error text from user, group, queue, workflow, chat and meeting room operations into
' the text shown to the user, through shared functions that keep no state. Most handlers lowercase
' the message, test it for known phrases in a fixed order, and replace the first match with a
' resource string or cut off a trailing part. Six of them put EGN0000001 and a space in front,
' while the user, business hours and holiday set handlers return the message as passed.
Imports Microsoft.VisualBasic

Public Class LyncErrorHandler

    'This class is used to format and handle  error to show user.    

    Public Shared Function HandleAddUserError(ByVal Message As String) As String

        ' Returns Message as passed, with no prefix and no phrase matching, and accepts Nothing
        ' because no method is called on it.
        Dim MessageToView As String = String.Empty

        Return Message

    End Function
    Public Shared Function HandleEditUserError(ByVal Message As String) As String

        Dim MessageToView As String = String.Empty

        Return Message

    End Function
    Public Shared Function HandleErrorForGroups(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        ' Matching is on the lowercased message, so the index name matches in any case; for
        ' example Violation of UNIQUE INDEX 'IX_Agents_UsersId' gives GroupsError. A Nothing
        ' message throws here because ToLower is called on it.
        If ErrorMessage.ToLower.Contains("unique index 'ix_agents_usersid'") Then
            ErrorToReturn = Resources.Content.GroupsError
        ElseIf ErrorMessage.ToLower.Contains("cannot find the instance") Then
            ErrorToReturn = Resources.Content.GroupNotFound
        Else
            ErrorToReturn = ErrorMessage
        End If
        ' Every outcome, including an unmatched message, is prefixed with EGN0000001 and one
        ' space.
        Return Resources.Content.EGN0000001 + " " + ErrorToReturn
    End Function

    Public Shared Function HandleErrorForQueues(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        ' The duplicate key test runs first, so a message that also mentions one to one
        ' enforcement maps to Lync228.
        If ErrorMessage.ToLower.Contains("cannot insert duplicate key") Then
            ErrorToReturn = Resources.Content.Lync228
        ElseIf ErrorMessage.ToLower.Contains("one to one enforcement") Then
            ' Keeps the text before "at c:\program". Without that marker the whole message is
            ' kept.
            Dim MarkerIndex As Integer = ErrorMessage.ToLower.IndexOf("at c:\program")
            ' For example, Rule one to one enforcement at C:\Program Files\x finds the marker at
            ' index 28 and keeps Rule one to one enforcement with its trailing space.
            ErrorToReturn = If(MarkerIndex >= 0, ErrorMessage.Substring(0, MarkerIndex), ErrorMessage)
        ElseIf ErrorMessage.ToLower.Contains("cannot find the instance") Then
            ErrorToReturn = Resources.Content.QueueNotFound
        Else
            ErrorToReturn = ErrorMessage
        End If
        Return Resources.Content.EGN0000001 + " " + ErrorToReturn
    End Function

    ''' <summary>
    ''' Returns the message unchanged, without the EGN0000001 prefix that the queue and workflow
    ''' handlers add.
    ''' </summary>
    Public Shared Function HandleErrorForBusinessHours(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        ErrorToReturn = ErrorMessage
        Return ErrorToReturn
    End Function
    Public Shared Function HandleErrorForHolidaySets(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        ErrorToReturn = ErrorMessage
        Return ErrorToReturn
    End Function
    Public Shared Function HandleErrorForWorkflows(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        If ErrorMessage.ToLower.Contains("one to one enforcement") Then
            ' Keeps the text from "The one to one" in any case, or else from the enforcement
            ' phrase itself.
            Dim StartIndex As Integer = ErrorMessage.IndexOf("The one to one", StringComparison.OrdinalIgnoreCase)
            ' For example, Error: the ONE TO ONE enforcement failed matches at index 7, and the
            ' result is the ONE TO ONE enforcement failed.
            If StartIndex < 0 Then StartIndex = ErrorMessage.IndexOf("one to one enforcement", StringComparison.OrdinalIgnoreCase)
            ErrorToReturn = ErrorMessage.Substring(StartIndex)
        ElseIf ErrorMessage.ToLower.Contains("cannot find the instance") Then
            ErrorToReturn = Resources.Content.WorkflowNotFound
        Else
            ErrorToReturn = ErrorMessage
        End If
        Return Resources.Content.EGN0000001 + " " + ErrorToReturn
    End Function
    Public Shared Function HandleErrorForChatCategory(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        If ErrorMessage.ToLower.Contains("duplicate category name") Then
            ErrorToReturn = Resources.Content.Lync036
        ElseIf ErrorMessage.ToLower.Contains(Resources.Content.SMI6111) Then
            ErrorToReturn = Resources.Content.SMI6113
        ElseIf ErrorMessage.Trim.ToLower.Contains("an item with the same key has already been added") Then
            ErrorToReturn = Resources.Content.ChatCategoryError

        ElseIf ErrorMessage.ToLower.Contains("following principals are not known") Then
            ErrorToReturn = Resources.Content.ChatCategoryError
        ElseIf ErrorMessage.ToLower.Contains("not in scope for") Then
            ErrorToReturn = Resources.Content.NotInScope
        ElseIf ErrorMessage.ToLower.Contains("does not exist") Then
            ErrorToReturn = Resources.Content.CategoryNotFound
        ElseIf ErrorMessage.ToLower.Contains("rooms are still present") Then
            ErrorToReturn = Resources.Content.SMI6110
        Else
            ErrorToReturn = ErrorMessage
        End If
        Return Resources.Content.EGN0000001 + " " + ErrorToReturn
    End Function
    Public Shared Function HandleErrorForChatRoom(ByVal ErrorMessage As String, ByVal EditMode As Boolean) As String

        Dim ErrorToReturn As String = String.Empty
        ' The same does not exist text maps to CategoryNotFound when EditMode is False and to
        ' RoomNotFound when it is True.
        If ErrorMessage.ToLower.Contains("does not exist") AndAlso Not EditMode Then
            ErrorToReturn = Resources.Content.CategoryNotFound
        ElseIf ErrorMessage.ToLower.Contains("does not exist") Then
            ErrorToReturn = Resources.Content.RoomNotFound
        ElseIf ErrorMessage.ToLower.Contains("duplicate room name") OrElse ErrorMessage.ToLower.Contains("duplicate chat room name") Then
            ErrorToReturn = Resources.Content.Lync304
        ElseIf ErrorMessage.ToLower.Contains("does not match any pool with persistent chat installed") Then
            ' Joins two resources with a colon and space, so the final text reads EGN0000001, a
            ' space, GN0000862, a colon and space, then SMI6113.
            ErrorToReturn = Resources.Content.GN0000862 + ": " + Resources.Content.SMI6113
        Else
            ErrorToReturn = ErrorMessage
        End If
        Return Resources.Content.EGN0000001 + " " + ErrorToReturn
    End Function
    Public Shared Function HandleErrorForCSMeetingRooms(ByVal ErrorMessage As String) As String

        Dim ErrorToReturn As String = String.Empty
        ' Keeps only the text before the first at c:\program in any case; for example Room busy at
        ' C:\Program Files\y gives Room busy followed by a space. No phrase is replaced by a
        ' resource here.
        If ErrorMessage.ToLower.Contains("at c:\program") Then
            ErrorToReturn = ErrorMessage.Substring(0, ErrorMessage.ToLower.IndexOf("at c:\program"))
        Else
            ErrorToReturn = ErrorMessage
        End If
        Return Resources.Content.EGN0000001 + " " + ErrorToReturn
    End Function

End Class
