' Fills permission and member pickers, checks mailbox quotas, writes quota cells, turns
' distribution-list membership edits into queued group jobs, drives PST export and import jobs,
' shapes export tables, builds profile downloads and composes audit text. The methods share no
' state of their own. Each one reads through the Exchange2007, Subscriptions, Products and
' SystemSettings calls and writes to page controls, job rows or audit entries. The membership
' methods rely on GetMemberEntitiesForDL for the eligible entities. Several stored and list values
' use "↝" and "×" as separators between ids, types and addresses.
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility

Public Class ExchangeHelper

    ''' <summary>
    ''' Fills the send on behalf button in CreateDistGroup, EditDistGroup
    ''' </summary>
    ''' <param name="UCSendOn"></param>
    ''' <remarks></remarks>
    Public Shared Sub FillPermissions(ByVal OrganizationId As String, ByVal UCSendOn As SelectableUserControl, ByVal UCSendAs As SelectableUserControl, ByVal UCFullAccessAMAPON As SelectableUserControl, ByVal UCFullAccessAMAPOFF As SelectableUserControl)
        ' The list starts empty so that, if the fetch below throws, the filters and fills still
        ' run against an empty list. Every picker then shows no items instead of the page failing.
        Dim dt As New List(Of ADObjectEntity)
        Try
            dt = Exchange2007.Standalone.GetExchangeMailboxesAndDLs(OrganizationId)
        Catch
        End Try
        ' EntityTypeDetail holds group kinds as digit strings, and these locals give the three
        ' codes compared below. After the removals, the list still holds non-shared mailboxes,
        ' distlists with detail "2", distlists with any detail other than "1" or "3", and every
        ' other entity type the fetch returned.
        Dim DistributionGroup As String = 3.ToString()
        Dim MailEnabledSecurityGroup As String = 2.ToString()
        Dim SecurityGroup As String = 1.ToString()
        ' The removals happen once, before any picker is filled, so all four controls below work
        ' from the same reduced list. Shared mailboxes are therefore never offered in any of them.
        dt.RemoveAll(Function(x) x.EntityType = "mailbox" AndAlso x.EntityTypeDetail = "Shared Mailbox")
        dt.RemoveAll(Function(x) x.EntityType = "distlist" AndAlso x.EntityTypeDetail = DistributionGroup)
        dt.RemoveAll(Function(x) x.EntityType = "distlist" AndAlso x.EntityTypeDetail = SecurityGroup)

        ''UCSendOn populate
        If Not UCSendOn Is Nothing Then
            ' Send-on-behalf receives the whole reduced list rather than a type filter. It is the
            ' only picker that can show entities other than mailboxes and distlists, and distlists
            ' whose detail is neither "1", "2" nor "3". Each picker is filled only when it is
            ' passed, so a page can pass Nothing for the ones it lacks.
            UCSendOn.FillSelectable(ADObjectEntity.GetListItems(dt), "", True, False)
        End If

        ''Send as populate. MAP and security groups can only be in send as permissions.
        If Not UCSendAs Is Nothing Then
            ' Mailboxes plus distlists whose detail is "2" are offered here. The predicate uses
            ' the non-short-circuit Or and And, which only matters for side effects, and both
            ' sides are plain string comparisons.
            UCSendAs.FillSelectable(ADObjectEntity.GetListItems(dt.FindAll(Function(x) (x.EntityType = "mailbox" Or (x.EntityType = "distlist" And x.EntityTypeDetail = MailEnabledSecurityGroup)))), "", True, False)
        End If


        ''UCFullAccessAMAPON populate
        If Not UCFullAccessAMAPON Is Nothing Then
            ' The AMAPON full-access picker is limited to mailboxes, so no group of any kind can
            ' be chosen in it.
            UCFullAccessAMAPON.FillSelectable(ADObjectEntity.GetListItems(dt.FindAll(Function(x) x.EntityType = "mailbox")), "", True, False)
        End If

        ''UCFullAccessAMAPOFF populate
        If Not UCFullAccessAMAPOFF Is Nothing Then
            ' The AMAPOFF picker allows the same set as send-as.
            ' VerifyItemDuplicationForFullAccess later rejects any value chosen in both
            ' full-access pickers.
            UCFullAccessAMAPOFF.FillSelectable(ADObjectEntity.GetListItems(dt.FindAll(Function(x) (x.EntityType = "mailbox" Or (x.EntityType = "distlist" And x.EntityTypeDetail = MailEnabledSecurityGroup)))), "", True, False)
        End If
    End Sub

    ''' <summary>
    ''' Asks the quota layer whether one more mailbox of the given type may be created. When it may
    ''' not, a quota error with a purchase-more link is put on the page's master. The result is
    ''' returned unchanged, so callers should stop creating the mailbox on False. MailboxType must
    ''' not be Nothing, because Equals is called on it.
    ''' </summary>
    Public Shared Function AddMailboxAllowed(ByVal MailboxType As String, ByVal ExchHostingId As String, ByVal CompanyId As String, ByVal CustomerId As String, ByVal ClientMode As Boolean, ByVal Page As System.Web.UI.Page) As Boolean
        Dim ResourceCode As String = "282"

        ' Type-to-code mapping: "Shared Mailbox" gives "326", and "User Mailbox" or "Linked
        ' Mailbox" give "285". Any other string, including an empty one or a differently cased
        ' name such as "shared mailbox", keeps the default "282", because Equals compares
        ' case-sensitively.
        If MailboxType.Equals("Shared Mailbox") Then
            ResourceCode = "326"
        ElseIf MailboxType.Equals("User Mailbox") Or MailboxType.Equals("Linked Mailbox") Then
            ResourceCode = "285"
        End If
        Dim Res As Boolean = False
        ' Any exception from the check is swallowed and leaves Res False. A failing lookup is
        ' therefore reported to the user as an exceeded quota, not as an error.
        Try
            Res = Exchange2007.Common.AddMailboxAllowed(Nothing, ExchHostingId, CompanyId, ResourceCode)
        Catch ex As Exception
        End Try
        If Not Res Then
            ' The wording after the "Mailbox:" label follows the same code: "282" uses DGN1110579,
            ' "326" uses DGN1110528, and "285" keeps the DGN1110570 default.
            Dim AppendText As String = Resources.Content.DGN1110570
            If ResourceCode = "282" Then
                AppendText = Resources.Content.DGN1110579
            ElseIf ResourceCode = "326" Then
                AppendText = Resources.Content.DGN1110528
            End If
            Dim TypeStr As String = Resources.Content.Mailbox & ": " & AppendText
            ' The message is built from the label, the type wording and MP090. It is passed
            ' through AppendPurchaseMoreLinkToQuotaErrorMessage together with the customer, the
            ' hosting id, the constant 16 and ClientMode, so that helper can attach its link.
            Helper.Msg_Error(Page.Master, Helper.AppendPurchaseMoreLinkToQuotaErrorMessage(TypeStr & " " & Resources.Content.MP090, CustomerId, ExchHostingId, CStr(16), ClientMode))
        End If
        Return Res
    End Function
    ''' <summary>
    ''' Writes the quota, net allowance, used and remaining figures for one resource into four table
    ''' cells. Worked example: Total 2, ParentQuota 5, Addon 3, Used 4 and AppendType " GB" give
    ''' Quota "2 GB", Net "10 + 3 &lt;GN00001489&gt; GB", Remain "9 GB" and UsedQuota "4 GB". A -1
    ''' in Total or ParentQuota, or an Addon at or below -1, shows the GN0000908 text instead of
    ''' numbers.
    ''' </summary>
    Public Shared Sub ShowResourceValue(ByVal Total As Double, ByVal Addon As Double, ByVal Used As Integer, ByVal Quota As System.Web.UI.HtmlControls.HtmlTableCell, ByVal Net As System.Web.UI.HtmlControls.HtmlTableCell, ByVal UsedQuota As System.Web.UI.HtmlControls.HtmlTableCell, ByVal Remain As System.Web.UI.HtmlControls.HtmlTableCell, ByVal ParentQuota As Double, Optional ByVal AppendType As String = "")
        ' When Total is -1, Quota, Net and Remain all show the GN0000908 text and AppendType is
        ' not added to them. Only the used cell is still written at the end.
        If Total = -1 Then
            Quota.InnerText = Resources.Content.GN0000908
            Net.InnerText = Resources.Content.GN0000908
            Remain.InnerText = Resources.Content.GN0000908
        Else
            Quota.InnerText = Total
            ' ParentQuota -1 shows GN0000908 for Net and Remain unless Total is 0. In that case
            ' the multiplication below runs with -1; with Used 3 the remainder comes out negative
            ' and is floored to "0".
            If ParentQuota = -1 And Not Total = 0 Then
                Net.InnerText = Resources.Content.GN0000908
                Remain.InnerText = Resources.Content.GN0000908
            Else
                ' Net is this level's total times the parent's multiplier, assigned as a Double
                ' and turned into text by implicit conversion. Remain is computed from the same
                ' product so the two figures agree.
                Net.InnerText = Total * ParentQuota
                ' An Addon of -1 or less tags Net with the SMI5962 text and sets Remain to
                ' GN0000908, so no numeric remainder is shown.
                If Addon <= -1 Then
                    Net.InnerText += " " & Resources.Content.SMI5962
                    Remain.InnerText = Resources.Content.GN0000908
                Else
                    ' A non-zero Addon is shown after the net figure as " + Addon GN00001489" and
                    ' is added into Remain. A zero Addon leaves Net as the bare product.
                    If Not Addon = 0 Then
                        Net.InnerText += " + " & Addon & " " & Resources.Content.GN00001489
                        Remain.InnerText = Total * ParentQuota + Addon - Used
                    Else
                        Remain.InnerText = Total * ParentQuota - Used
                    End If
                End If
            End If
            ' Remain is parsed back to a number only to floor it at zero; for example, 10 - 12
            ' gives "-2", which becomes "0". When Remain holds resource text, CDbl throws and the
            ' catch leaves the text as it is.
            Try
                If CDbl(Remain.InnerText) < 0 Then Remain.InnerText = "0"
            Catch ex As Exception
            End Try
            ' The unit suffix is appended last, after the clamp, because a suffix such as " GB"
            ' would make CDbl fail on every value.
            Quota.InnerText += AppendType
            Net.InnerText += AppendType
            Remain.InnerText += AppendType
        End If
        ' A negative Used shows the fixed word "Unlimited" with no suffix; otherwise the number
        ' plus AppendType is shown. This runs for every Total, including -1.
        UsedQuota.InnerText = IIf(Used < 0, "Unlimited", Used.ToString() + AppendType)
    End Sub
    ''' <summary>
    ''' Boolean variant of ShowResourceValue. The quota cell is an icon, a second parent multiplier
    ''' joins the product, and no unit suffix is applied. The yes icon shows when Total plus Addon
    ''' is at least 1, or when either one is -1. For example, Total 0 with Addon 1 shows yes, and
    ''' Total 0 with Addon 0 shows the error icon.
    ''' </summary>
    Public Shared Sub ShowBooleanResourceValue(ByVal Total As Double, ByVal Addon As Double, ByVal Used As Integer, ByVal Quota As System.Web.UI.WebControls.Image, ByVal Net As System.Web.UI.HtmlControls.HtmlTableCell, ByVal UsedQuota As System.Web.UI.HtmlControls.HtmlTableCell, ByVal Remain As System.Web.UI.HtmlControls.HtmlTableCell, ByVal ParentQuota As Double, ByVal Parent2Quota As Double)
        If Total + Addon >= 1 Or Total = -1 Or Addon = -1 Then
            Quota.ImageUrl = "~/App_Themes/Default/Images/icons/yes.png"
        Else
            Quota.ImageUrl = "~/App_Themes/Default/Images/icons/error.png"
        End If
        ' The GN0000908 branches are tried in order: first ParentQuota -1 with both Parent2Quota
        ' and Total non-zero, then Parent2Quota -1 with Total non-zero, then Total -1. Any other
        ' combination falls through to the product. For example, ParentQuota -1 with Parent2Quota
        ' 0 and Total 1 gives a zero product.
        If ParentQuota = -1 And Not Parent2Quota = 0 And Not Total = 0 Then
            Net.InnerText = Resources.Content.GN0000908
            Remain.InnerText = Resources.Content.GN0000908
        ElseIf Parent2Quota = -1 And Not Total = 0 Then
            Net.InnerText = Resources.Content.GN0000908
            Remain.InnerText = Resources.Content.GN0000908
        ElseIf Total = -1 Then
            Net.InnerText = Resources.Content.GN0000908
            Remain.InnerText = Resources.Content.GN0000908
        Else
            ' Net is Total × ParentQuota × Parent2Quota. For example, 1 × 1 × 1 with Addon 2 and
            ' Used 1 shows Net "1 + 2 <GN00001489>" and Remain 2.
            Net.InnerText = Total * ParentQuota * Parent2Quota
            If Addon <= -1 Then
                Net.InnerText += " " & Resources.Content.SMI5962
                Remain.InnerText = Resources.Content.GN0000908
            Else
                If Not Addon = 0 Then
                    Net.InnerText += " + " & Addon & " " & Resources.Content.GN00001489
                    Remain.InnerText = Total * ParentQuota * Parent2Quota + Addon - Used
                Else
                    Remain.InnerText = Total * ParentQuota * Parent2Quota - Used
                End If
            End If
            ' Same zero floor as in ShowResourceValue: text values make CDbl throw and are kept as
            ' they are.
            Try
                If CDbl(Remain.InnerText) < 0 Then Remain.InnerText = "0"
            Catch ex As Exception
            End Try
        End If
        ' Used is compared as text here, so only exactly -1 shows "Unlimited" and other negatives
        ' are shown as numbers. ShowResourceValue, by contrast, treats every negative as
        ' unlimited.
        UsedQuota.InnerText = If(Used.ToString = "-1", "Unlimited", Used.ToString)
    End Sub

    ''' <summary>
    ''' ListBox-based overload that queues one add-member job per item in LBX_Selected for the list
    ''' DListId, writes an audit entry per item and shows a success message. Each item value holds a
    ''' database id and an entity type joined by "↝" or "|", for example "42↝mailbox" or
    ''' "42|contact". Returns False when the list box is empty or any step throws; the loop is not
    ''' undone for items already handled.
    ''' </summary>
    Public Shared Function AddDLMembers(ByVal DListId As String, ByVal Page As System.Web.UI.Page, ByVal OneMemberIsRequired As Boolean, ByVal LBX_Selected As System.Web.UI.WebControls.ListBox, ByVal CompanyId As String, ByVal CustomerId As String, ByVal ExHostingID As String, ByVal OrganizationID As String, ByVal ActionBy As String) As Boolean
        Dim MemberId As String
        Dim dr As System.Data.SqlClient.SqlDataReader
        Dim Result As Boolean = True
        Dim MemberDisplayName As String = ""
        Dim DLPrimaryEmail As String = ""
        Try
            ' The list's primary email is fetched before anything else. It appears in every job
            ' description, job detail and audit entry below, and the failure audit can use it if a
            ' later step throws.
            DLPrimaryEmail = Exchange2007.HMC40.GetDListPrimaryEmail(DListId)
            ' An empty selection shows GN0000311 and skips the whole loop, so this overload never
            ' queues anything without at least one item.
            If LBX_Selected.Items.Count = 0 Then
                Helper.Msg_Error(Page.Master, Resources.Content.GN0000311)
                Result = False
            End If
            If Result Then
                Dim MemberType As String = ""
                Dim MemberDBId As String = ""
                For Each Item As System.Web.UI.WebControls.ListItem In LBX_Selected.Items
                    MemberId = Item.Value
                    ' The separator is chosen per item: values containing "↝" are split on it, and
                    ' all others on "|". Index 0 is the database id and index 1 the type. An item
                    ' with neither separator throws on index 1 and sends the whole call to the
                    ' failure path.
                    Dim Sep As String = IIf(MemberId.Contains("↝"), "↝", "|")
                    MemberType = MemberId.Split(Sep)(1)
                    MemberDBId = MemberId.Split(Sep)(0)
                    ' Each branch reads the member's display name and address from its own source
                    ' and closes the reader before the next query. It then queues a job whose
                    ' detail text is "Name [email]×listEmail". The action codes passed are 7, 14,
                    ' 80 and 15 for mailbox, contact, mail user and distlist. An unrecognised type
                    ' queues nothing but is still audited below.
                    If MemberType = "mailbox" Then
                        dr = Exchange2007.HMC40.GetMBDetail(MemberDBId)
                        ' Read is not checked. If no row exists, the column read throws, and the
                        ' catch reports the error with the display name left over from the
                        ' previous member.
                        dr.Read()
                        Dim ldapUrl As String = dr("UserLDAPUrl")
                        MemberDisplayName = dr("MailboxDisplayName")
                        dr.Close()
                        Dim MemberPrimaryEmail As String = Exchange2007.HMC40.GetPrimaryEmailByMBID(MemberDBId)
                        Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add MailBox " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 7, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                    ElseIf MemberType = "contact" Then
                        dr = Exchange2007.HMC40.GetMailContact(MemberDBId)
                        dr.Read()
                        MemberDisplayName = dr("MailContactDisplayName")
                        Dim ExternalEmailAddress As String = dr("ExternalEmailAddress")
                        Dim ldapUrl As String = dr("ContactLDAPUrl")
                        dr.Close()
                        Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Mail Contact " & MemberDisplayName & " [" & ExternalEmailAddress & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 14, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & ExternalEmailAddress & "]" & "×" & DLPrimaryEmail)
                    ElseIf MemberType = "mailuser" Then
                        dr = Exchange2007.Standalone.GetMailUser(OrganizationID, MemberDBId)
                        dr.Read()
                        MemberDisplayName = dr("DisplayName")
                        Dim ExternalEmailAddress As String = dr("ExternalEmailAddress")
                        Dim ldapUrl As String = dr("UserLDAPURL")
                        dr.Close()
                        Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Mail User " & MemberDisplayName & " [" & ExternalEmailAddress & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 80, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & ExternalEmailAddress & "]" & "×" & DLPrimaryEmail)
                    ElseIf MemberType = "distlist" Then
                        ' A list is never queued as a member of itself; the item is skipped with
                        ' no job and no audit entry.
                        If DListId = MemberDBId Then
                            Continue For
                        End If
                        dr = Exchange2007.HMC40.GetDistributionList(MemberDBId)
                        dr.Read()
                        MemberDisplayName = dr("DistListName")
                        Dim EmailAddress As String = dr("EmailAddress")
                        Dim ldapUrl As String = dr("LDAPGroup")
                        dr.Close()
                        Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Distribution List " & MemberDisplayName & " [" & EmailAddress & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 15, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & EmailAddress & "]" & "×" & DLPrimaryEmail)
                    End If
                    ' Audit failures are swallowed per item, so a logging problem does not stop
                    ' the remaining members from being queued. GetAuditLogOrgInfo with "16"
                    ' appends the customer id and organization name to the title.
                    Try
                        Dim EventAuditTitle As String = "Exchange Distribution List member has been added successfully. Member=" + Item.Text + "," + GetAuditLogOrgInfo(OrganizationID, "16")
                        Dim EventAuditNotes As String = EventAuditTitle + ", DLEmail = " + DLPrimaryEmail
                        SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, Page.Session("AuditAccount"), Nothing)
                    Catch ex As Exception
                    End Try
                Next
                Result = True
                Utility.Msg_Success(Page.Master, Resources.Content.Exch00923)
            End If
        Catch ex As Exception
            ' The failure audit names the last display name read, which may belong to the member
            ' being processed or to an earlier one. Errors from audit logging are swallowed, so
            ' the user still sees EGN0000001 with the exception message.
            Result = False
            Try
                Dim EventAuditTitle As String = "Error while adding Exchange DistributionList member. DLEmail=" + DLPrimaryEmail + ", Member=" + MemberDisplayName + "," + GetAuditLogOrgInfo(OrganizationID, "16")
                Dim EventAuditNotes As String = EventAuditTitle + "<br/>ExceptionDetails: " + ex.Message
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, Page.Session("AuditAccount"), Nothing)
            Catch
            End Try
            Helper.Msg_Error(Page.Master, Resources.Content.EGN0000001 & " : " & ex.Message)
        Finally
            ' Readers are normally closed inside each branch. This closes the one left open when a
            ' read or column access threw mid-branch.
            If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Makes a list's membership match the picker in one call. It compares the selected values with
    ''' CurrentMemberVals, queues add jobs for newly selected entities and remove jobs for
    ''' deselected ones, and leaves values in PendingMembershipVals untouched. Returns True with a
    ''' success message when at least one job was queued. When nothing changed, it throws internally
    ''' and returns False, showing the error and writing a failed audit entry.
    ''' </summary>
    Public Shared Function SetDLMembers(ByVal DListId As String, ByVal Page As System.Web.UI.Page, ByVal OneMemberIsRequired As Boolean, ByVal UCListMember As SelectableUserControl, ByVal CompanyId As String, ByVal CustomerId As String, ByVal ExHostingID As String, ByVal OrganizationID As String, ByVal ActionBy As String, ByVal CurrentMemberVals As List(Of String), ByVal PendingMembershipVals As List(Of String)) As Boolean
        Dim HostedOrgId As String = ""
        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim Result As Boolean = True
        Dim DLPrimaryEmail As String = ""
        Dim MemberDisplayName As String = ""
        Dim Type As Constants.DistributionListType
        Try
            ' The list's email, its DistributionListType and the organization's HostedOrgID are
            ' read first. The entity lookup below needs the type and the hosted org id, and the
            ' type decides which member kinds are allowed.
            DLPrimaryEmail = Exchange2007.HMC40.GetDListPrimaryEmail(DListId)
            dr = Exchange2007.Standalone.GetDistributionList(DListId)
            dr.Read()
            Type = dr("DistributionListType")
            dr.Close()
            dr = Exchange2007.HMC40.GetOrganization(OrganizationID)
            dr.Read()
            HostedOrgId = dr("HostedOrgID").ToString
            dr.Close()

            ' SelectedCount is checked before any diffing. Clearing every member in the picker is
            ' therefore rejected with GN0000311 instead of queuing removals for all current
            ' members.
            If UCListMember.SelectedCount = 0 Then
                Helper.Msg_Error(Page.Master, Resources.Content.GN0000311)
                Result = False
            End If

            If Result Then
                Dim MemberType As String = ""
                Dim MemberDBId As String = ""
                Dim AnyMemberAdded As Boolean = False
                Dim AnyMemberRemoved As Boolean = False
                Dim selected As List(Of String) = UCListMember.GetSelectedListItemValues()
                Dim unselected As New List(Of String)

                ' After this loop, selected holds only values that are not yet members (to add),
                ' and unselected holds current members that are no longer selected (to remove).
                ' Example: current {A, B} and selected {A, C, D} give selected {C, D} and
                ' unselected {B}. Existence is tested ignoring case.
                If Not CurrentMemberVals Is Nothing AndAlso CurrentMemberVals.Count > 0 Then
                    For Each item As String In CurrentMemberVals
                        If (selected.Exists(Function(i) i.Equals(item, StringComparison.OrdinalIgnoreCase))) Then
                            selected.Remove(item)
                        Else
                            unselected.Add(item)
                        End If
                    Next
                End If

                ' Values with a membership change still pending are dropped from both lists, so no
                ' second job is queued for them. Continuing the example with pending {C}: selected
                ' becomes {D} and unselected stays {B}, so one add and one remove are queued.
                If Not PendingMembershipVals Is Nothing AndAlso PendingMembershipVals.Count > 0 Then
                    For Each item As String In PendingMembershipVals
                        If (selected.Exists(Function(i) i.Equals(item, StringComparison.OrdinalIgnoreCase))) Then
                            selected.Remove(item)
                        End If

                        If (unselected.Exists(Function(i) i.Equals(item, StringComparison.OrdinalIgnoreCase))) Then
                            unselected.Remove(item)
                        End If
                    Next
                End If

                If Not selected Is Nothing AndAlso selected.Count > 0 Then
                    ' Selected values are resolved against the eligible-member list from
                    ' GetMemberEntitiesForDL, which for room lists holds only room mailboxes. That
                    ' list is built once, when the For Each evaluates its source.
                    For Each oADObjectEntity As ADObjectEntity In ADObjectEntity.GetSelectedEntitiesBasedOnDBIdandEntityType(GetMemberEntitiesForDL(OrganizationID, HostedOrgId, DListId, Type), selected)
                        MemberType = oADObjectEntity.EntityType
                        MemberDBId = oADObjectEntity.EntityDBId
                        Dim MemberPrimaryEmail As String = ""
                        Dim ldapUrl As String = ""
                        ' For room lists only mailboxes whose MailboxType is "room mailbox" (in
                        ' any case) are queued. Contacts, mail users and nested lists are skipped
                        ' without a database read. For other list types every member kind is
                        ' allowed except the list itself. A mailbox's details and primary email
                        ' are read before the room test, so a non-room mailbox still costs two
                        ' queries.
                        If MemberType = "mailbox" Then
                            dr = Exchange2007.HMC40.GetMBDetail(MemberDBId)
                            dr.Read()
                            ldapUrl = dr("UserLDAPUrl")
                            MemberDisplayName = dr("MailboxDisplayName")
                            Dim MailboxType As String = dr("MailboxType")
                            dr.Close()
                            MemberPrimaryEmail = Exchange2007.HMC40.GetPrimaryEmailByMBID(MemberDBId)
                            If Type = Constants.DistributionListType.Room And Not MailboxType.ToLower().Equals("room mailbox") Then
                                Continue For
                            End If
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add MailBox " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 7, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                            AnyMemberAdded = True
                        ElseIf MemberType = "contact" Then
                            If Not Type = Constants.DistributionListType.Room Then
                                dr = Exchange2007.HMC40.GetMailContact(MemberDBId)
                                dr.Read()
                                MemberDisplayName = dr("MailContactDisplayName")
                                MemberPrimaryEmail = dr("ExternalEmailAddress")
                                ldapUrl = dr("ContactLDAPUrl")
                                dr.Close()
                                Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Mail Contact " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 14, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                                AnyMemberAdded = True
                            End If
                        ElseIf MemberType = "mailuser" Then
                            If Not Type = Constants.DistributionListType.Room Then
                                dr = Exchange2007.Standalone.GetMailUser(OrganizationID, MemberDBId)
                                dr.Read()
                                MemberDisplayName = dr("DisplayName")
                                MemberPrimaryEmail = dr("ExternalEmailAddress")
                                ldapUrl = dr("UserLDAPURL")
                                dr.Close()
                                Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Mail User " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 80, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                                AnyMemberAdded = True
                            End If
                        ElseIf MemberType = "distlist" Then
                            If Not Type = Constants.DistributionListType.Room Then
                                If DListId = MemberDBId Then
                                    Continue For
                                End If
                                dr = Exchange2007.HMC40.GetDistributionList(MemberDBId)
                                dr.Read()
                                MemberDisplayName = dr("DistListName")
                                MemberPrimaryEmail = dr("EmailAddress")
                                ldapUrl = dr("LDAPGroup")
                                dr.Close()
                                Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Distribution List " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 15, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                                AnyMemberAdded = True
                            End If
                        End If
                        If AnyMemberAdded Then
                            Try
                                ' The audit text uses the entity text from the eligible-member
                                ' list, not the display name read from the database.
                                Dim EventAuditTitle As String = "Exchange Distribution List member has been added successfully. Member=" & oADObjectEntity.EntityText
                                Dim EventAuditNotes As String = EventAuditTitle & ", DLEmail = " & DLPrimaryEmail
                                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, Page.Session("AuditAccount"), Nothing)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End If

                ' The removal pass mirrors the add pass, with action codes 21, 58, 81 and 59 and
                ' the same room-list and self-membership rules. For a room list, only room
                ' mailboxes are ever removed here.
                If Not unselected Is Nothing AndAlso unselected.Count > 0 Then
                    For Each oADObjectEntity As ADObjectEntity In ADObjectEntity.GetSelectedEntitiesBasedOnDBIdandEntityType(GetMemberEntitiesForDL(OrganizationID, HostedOrgId, DListId, Type), unselected)
                        MemberType = oADObjectEntity.EntityType
                        MemberDBId = oADObjectEntity.EntityDBId
                        Dim MemberPrimaryEmail As String = ""
                        Dim ldapUrl As String = ""
                        If MemberType = "mailbox" Then
                            dr = Exchange2007.HMC40.GetMBDetail(MemberDBId)
                            dr.Read()
                            ldapUrl = dr("UserLDAPUrl")
                            MemberDisplayName = dr("MailboxDisplayName")
                            Dim MailboxType As String = dr("MailboxType")
                            dr.Close()
                            MemberPrimaryEmail = Exchange2007.HMC40.GetPrimaryEmailByMBID(MemberDBId)
                            If Type = Constants.DistributionListType.Room And Not MailboxType.ToLower().Equals("room mailbox") Then
                                Continue For
                            End If
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove MailBox " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 21, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                            AnyMemberRemoved = True
                        ElseIf MemberType = "contact" Then
                            If Not Type = Constants.DistributionListType.Room Then
                                dr = Exchange2007.HMC40.GetMailContact(MemberDBId)
                                dr.Read()
                                MemberDisplayName = dr("MailContactDisplayName")
                                MemberPrimaryEmail = dr("ExternalEmailAddress")
                                ldapUrl = dr("ContactLDAPUrl")
                                dr.Close()
                                Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove Mail Contact " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 58, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                                AnyMemberRemoved = True
                            End If
                        ElseIf MemberType = "mailuser" Then
                            If Not Type = Constants.DistributionListType.Room Then
                                dr = Exchange2007.Standalone.GetMailUser(OrganizationID, MemberDBId)
                                dr.Read()
                                MemberDisplayName = dr("DisplayName")
                                MemberPrimaryEmail = dr("ExternalEmailAddress")
                                ldapUrl = dr("UserLDAPURL")
                                dr.Close()
                                Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove Mail User " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 81, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                                AnyMemberRemoved = True
                            End If
                        ElseIf MemberType = "distlist" Then
                            If Not Type = Constants.DistributionListType.Room Then
                                If DListId = MemberDBId Then
                                    Continue For
                                End If
                                dr = Exchange2007.HMC40.GetDistributionList(MemberDBId)
                                dr.Read()
                                MemberDisplayName = dr("DistListName")
                                MemberPrimaryEmail = dr("EmailAddress")
                                ldapUrl = dr("LDAPGroup")
                                dr.Close()
                                Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove Distribution List " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 59, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                                AnyMemberRemoved = True
                            End If
                        End If
                        If AnyMemberRemoved Then
                            Try
                                Dim EventAuditTitle As String = "Exchange Distribution List member has been removed successfully. Member=" & oADObjectEntity.EntityText
                                Dim EventAuditNotes As String = EventAuditTitle & ", DLEmail=" & DLPrimaryEmail
                                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, Page.Session("AuditAccount"), Nothing)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End If

                ' Zero queued jobs in both passes counts as a failure. The thrown exception goes
                ' to the catch below, which logs a failed audit entry and shows EGN0000001 with
                ' the "No member added to or removed from DL" text. This happens, for example,
                ' when the only changes involve members with pending actions.
                If AnyMemberAdded OrElse AnyMemberRemoved Then
                    Result = True
                    Utility.Msg_Success(Page.Master, Resources.Content.Exch00923)
                Else
                    Throw New Exception("No member added to or removed from DL = " & DLPrimaryEmail)
                End If
            End If
        Catch ex As Exception
            Result = False
            Try
                Dim EventAuditTitle As String = "Error in setting Exchange DistributionList members."
                Dim EventAuditNotes As String = EventAuditTitle & "<br/>ExceptionDetails: " & ex.Message
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, Page.Session("AuditAccount"), Nothing)
            Catch
            End Try
            Helper.Msg_Error(Page.Master, Resources.Content.EGN0000001 & " : " & ex.Message)
        Finally
            ' Closes the last reader if an exception left it open; the readers for the list, the
            ' organization and each member are otherwise closed right after use.
            If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Picker-based overload of AddDLMembers. It reads the list's type and the hosted org id,
    ''' resolves the selected values through GetMemberEntitiesForDL, and queues one add job per
    ''' entity with the same room-list and self-membership rules as SetDLMembers, auditing each one.
    ''' Unlike the ListBox overload, it fails with an error when no job at all was queued.
    ''' </summary>
    Public Shared Function AddDLMembers(ByVal DListId As String, ByVal Page As System.Web.UI.Page, ByVal OneMemberIsRequired As Boolean, ByVal UCListMember As SelectableUserControl, ByVal CompanyId As String, ByVal CustomerId As String, ByVal ExHostingID As String, ByVal OrganizationID As String, ByVal ActionBy As String) As Boolean
        Dim HostedOrgId As String = ""
        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim Result As Boolean = True
        Dim DLPrimaryEmail As String = ""
        Dim MemberDisplayName As String = ""
        Dim Type As Constants.DistributionListType
        Try
            DLPrimaryEmail = Exchange2007.HMC40.GetDListPrimaryEmail(DListId)
            dr = Exchange2007.Standalone.GetDistributionList(DListId)
            dr.Read()
            Type = dr("DistributionListType")
            dr.Close()
            dr = Exchange2007.HMC40.GetOrganization(OrganizationID)
            dr.Read()
            HostedOrgId = dr("HostedOrgID").ToString
            dr.Close()

            If UCListMember.SelectedCount = 0 Then
                Helper.Msg_Error(Page.Master, Resources.Content.GN0000311)
                Result = False
            End If

            If Result Then
                Dim MemberType As String = ""
                Dim MemberDBId As String = ""
                Dim AnyMemberAdded As Boolean = False
                ' GetMemberEntitiesForDL runs once, when the For Each evaluates its source
                ' expression, not once per item.
                For Each oADObjectEntity As ADObjectEntity In ADObjectEntity.GetSelectedEntitiesBasedOnDBIdandEntityType(GetMemberEntitiesForDL(OrganizationID, HostedOrgId, DListId, Type), UCListMember.GetSelectedListItemValues())
                    MemberType = oADObjectEntity.EntityType
                    MemberDBId = oADObjectEntity.EntityDBId
                    Dim MemberPrimaryEmail As String = ""
                    Dim ldapUrl As String = ""
                    If MemberType = "mailbox" Then
                        dr = Exchange2007.HMC40.GetMBDetail(MemberDBId)
                        dr.Read()
                        ldapUrl = dr("UserLDAPUrl")
                        MemberDisplayName = dr("MailboxDisplayName")
                        Dim MailboxType As String = dr("MailboxType")
                        dr.Close()
                        MemberPrimaryEmail = Exchange2007.HMC40.GetPrimaryEmailByMBID(MemberDBId)
                        If Type = Constants.DistributionListType.Room And Not MailboxType.ToLower().Equals("room mailbox") Then
                            Continue For
                        End If
                        Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add MailBox " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 7, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                        AnyMemberAdded = True
                    ElseIf MemberType = "contact" Then
                        If Not Type = Constants.DistributionListType.Room Then
                            dr = Exchange2007.HMC40.GetMailContact(MemberDBId)
                            dr.Read()
                            MemberDisplayName = dr("MailContactDisplayName")
                            MemberPrimaryEmail = dr("ExternalEmailAddress")
                            ldapUrl = dr("ContactLDAPUrl")
                            dr.Close()
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Mail Contact " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 14, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                            AnyMemberAdded = True
                        End If
                    ElseIf MemberType = "mailuser" Then
                        If Not Type = Constants.DistributionListType.Room Then
                            dr = Exchange2007.Standalone.GetMailUser(OrganizationID, MemberDBId)
                            dr.Read()
                            MemberDisplayName = dr("DisplayName")
                            MemberPrimaryEmail = dr("ExternalEmailAddress")
                            ldapUrl = dr("UserLDAPURL")
                            dr.Close()
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Mail User " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 80, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                            AnyMemberAdded = True
                        End If
                    ElseIf MemberType = "distlist" Then
                        If Not Type = Constants.DistributionListType.Room Then
                            If DListId = MemberDBId Then
                                Continue For
                            End If
                            dr = Exchange2007.HMC40.GetDistributionList(MemberDBId)
                            dr.Read()
                            MemberDisplayName = dr("DistListName")
                            MemberPrimaryEmail = dr("EmailAddress")
                            ldapUrl = dr("LDAPGroup")
                            dr.Close()
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Add Distribution List " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 15, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                            AnyMemberAdded = True
                        End If
                    End If
                    If AnyMemberAdded Then
                        Try
                            Dim EventAuditTitle As String = "Exchange Distribution List member has been added successfully. Member=" & oADObjectEntity.EntityText
                            Dim EventAuditNotes As String = EventAuditTitle & ", DLEmail = " & DLPrimaryEmail
                            SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, Page.Session("AuditAccount"), Nothing)
                        Catch ex As Exception
                        End Try
                    End If
                Next
                ' Returning True requires at least one queued job. A selection made only of
                ' skipped entities, such as contacts for a room list, is thrown to the catch and
                ' reported as "No member added for DL".
                If AnyMemberAdded Then
                    Result = True
                    Utility.Msg_Success(Page.Master, Resources.Content.Exch00923)
                Else
                    Throw New Exception("No member added for DL = " & DLPrimaryEmail)
                End If
            End If
        Catch ex As Exception
            Result = False
            Try
                Dim EventAuditTitle As String = "Error while adding Exchange DistributionList member."
                Dim EventAuditNotes As String = EventAuditTitle & "<br/>ExceptionDetails: " & ex.Message
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, Page.Session("AuditAccount"), Nothing)
            Catch
            End Try
            Helper.Msg_Error(Page.Master, Resources.Content.EGN0000001 & " : " & ex.Message)
        Finally
            If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Queues one remove job per selected entity, with action codes 21, 58, 81 and 59 and the same
    ''' room-list and self-membership rules as SetDLMembers. Selected values are resolved against
    ''' the same eligible list that adding uses. It does not check whether any job was queued: once
    ''' the loop finishes, it always reports success.
    ''' </summary>
    Public Shared Function RemoveDLMembers(ByVal DListId As String, ByVal Page As System.Web.UI.Page, ByVal OneMemberIsRequired As Boolean, ByVal UCListMember As SelectableUserControl, ByVal CompanyId As String, ByVal CustomerId As String, ByVal ExHostingID As String, ByVal OrganizationID As String, ByVal ActionBy As String) As Boolean
        Dim HostedOrgId As String = ""

        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim Result As Boolean = True
        Dim MemberDisplayName As String = ""
        Dim DLPrimaryEmail As String = ""
        Dim Type As Constants.DistributionListType
        Try
            DLPrimaryEmail = Exchange2007.HMC40.GetDListPrimaryEmail(DListId)
            dr = Exchange2007.Standalone.GetDistributionList(DListId)
            dr.Read()
            Type = dr("DistributionListType")
            dr.Close()

            dr = Exchange2007.HMC40.GetOrganization(OrganizationID)
            dr.Read()
            HostedOrgId = dr("HostedOrgID").ToString
            dr.Close()

            If UCListMember.SelectedCount = 0 Then
                Helper.Msg_Error(Page.Master, Resources.Content.GN0000311)
                Result = False
            End If

            If Result Then
                Dim MemberType As String = ""
                Dim MemberDBId As String = ""
                For Each oADObjectEntity As ADObjectEntity In ADObjectEntity.GetSelectedEntitiesBasedOnDBIdandEntityType(GetMemberEntitiesForDL(OrganizationID, HostedOrgId, DListId, Type), UCListMember.GetSelectedListItemValues())
                    MemberType = oADObjectEntity.EntityType
                    MemberDBId = oADObjectEntity.EntityDBId
                    Dim MemberPrimaryEmail As String = ""
                    Dim ldapUrl As String = ""
                    If MemberType = "mailbox" Then
                        dr = Exchange2007.HMC40.GetMBDetail(MemberDBId)
                        dr.Read()
                        ldapUrl = dr("UserLDAPUrl")
                        MemberDisplayName = dr("MailboxDisplayName")
                        Dim MailboxType As String = dr("MailboxType")
                        dr.Close()
                        MemberPrimaryEmail = Exchange2007.HMC40.GetPrimaryEmailByMBID(MemberDBId)
                        If Type = Constants.DistributionListType.Room And Not MailboxType.ToLower().Equals("room mailbox") Then
                            Continue For
                        End If
                        Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove MailBox " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 21, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                    ElseIf MemberType = "contact" Then
                        If Not Type = Constants.DistributionListType.Room Then
                            dr = Exchange2007.HMC40.GetMailContact(MemberDBId)
                            dr.Read()
                            MemberDisplayName = dr("MailContactDisplayName")
                            MemberPrimaryEmail = dr("ExternalEmailAddress")
                            ldapUrl = dr("ContactLDAPUrl")
                            dr.Close()
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove Mail Contact " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 58, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                        End If
                    ElseIf MemberType = "mailuser" Then
                        If Not Type = Constants.DistributionListType.Room Then
                            dr = Exchange2007.Standalone.GetMailUser(OrganizationID, MemberDBId)
                            dr.Read()
                            MemberDisplayName = dr("DisplayName")
                            MemberPrimaryEmail = dr("ExternalEmailAddress")
                            ldapUrl = dr("UserLDAPURL")
                            dr.Close()
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove Mail User " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 81, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                        End If
                    ElseIf MemberType = "distlist" Then
                        If Not Type = Constants.DistributionListType.Room Then
                            If DListId = MemberDBId Then
                                Continue For
                            End If
                            dr = Exchange2007.HMC40.GetDistributionList(MemberDBId)
                            dr.Read()
                            MemberDisplayName = dr("DistListName")
                            MemberPrimaryEmail = dr("EmailAddress")
                            ldapUrl = dr("LDAPGroup")
                            dr.Close()
                            Exchange2007.Standalone.Insert_ExchangeGroupJobs("Remove Distribution List " & MemberDisplayName & " [" & MemberPrimaryEmail & "] in Distribution list " & DLPrimaryEmail & ".", CompanyId, CustomerId, ExHostingID, OrganizationID, MemberDBId, 59, DateTime.Now, ActionBy, DListId, Constants.ExchangeGroupActionsAccountType.DistributionGroup, MemberDisplayName & " [" & MemberPrimaryEmail & "]" & "×" & DLPrimaryEmail)
                        End If
                    End If
                    ' Audit failures are swallowed, so one logging error does not stop later
                    ' removals.
                    Try
                        Dim EventAuditTitle As String = "Exchange Distribution List member has been removed successfully. Member=" & oADObjectEntity.EntityText
                        Dim EventAuditNotes As String = EventAuditTitle & ", DLEmail=" & DLPrimaryEmail
                        SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, Page.Session("AuditAccount"), Nothing)
                    Catch ex As Exception
                    End Try
                Next
                Result = True
                Utility.Msg_Success(Page.Master, Resources.Content.Exch00923)
            End If
        Catch ex As Exception
            Result = False
            Try
                Dim EventAuditTitle As String = "Error while removing Exchange DistributionList member. DLEmail=" + DLPrimaryEmail + ", Member=" + MemberDisplayName
                Dim EventAuditNotes As String = EventAuditTitle + "<br/>ExceptionDetails: " + ex.Message
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.ExchangeService, Constants.EventItem.Exchange, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, Page.Session("AuditAccount"), Nothing)
            Catch
            End Try
            Helper.Msg_Error(Page.Master, Resources.Content.EGN0000001 & " : " & ex.Message)
        Finally
            If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns the entities that may be offered as members of a list of the given type.
    ''' Distribution group and security group lists get every entity from
    ''' GetExchangeEntitiesWithMailUsers, minus the list itself. Any other type, including Room,
    ''' gets room mailboxes only. An empty or Nothing DLID skips the self-removal.
    ''' </summary>
    Public Shared Function GetMemberEntitiesForDL(ByVal OrganizationId As String, ByVal HostedOrgId As String, ByVal DLID As String, ByVal Type As Constants.DistributionListType) As List(Of ADObjectEntity)
        Dim DListId As String = DLID
        Dim ReturnValue As New List(Of ADObjectEntity)
        If Type = Constants.DistributionListType.DistributionGroup Or Type = Constants.DistributionListType.SecurityGroup Then
            ''Filter out own DL
            ReturnValue = Exchange2007.Standalone.GetExchangeEntitiesWithMailUsers(OrganizationId, HostedOrgId)
            If Not String.IsNullOrEmpty(DListId) Then
                ' Find returns Nothing when the list is not in the result, and Remove(Nothing)
                ' then removes nothing, so no separate check is needed.
                ReturnValue.Remove(ReturnValue.Find(Function(p) p.EntityDBId = DListId And p.EntityType = "distlist"))
            End If

            ''Filter out Room DL if dl is not type SecurityGroup
            If Not Type = Constants.DistributionListType.SecurityGroup Then
                ' For distribution group lists, only distlists whose EntityTypeDetail is "2" or
                ' "0" are kept, and all other detail values are dropped. Security group lists keep
                ' every distlist except themselves.
                Dim SecurityGroup As String = 2.ToString()
                Dim DistributionGroup As String = 0.ToString()
                ReturnValue.RemoveAll(Function(p) p.EntityType = "distlist" AndAlso p.EntityTypeDetail <> SecurityGroup AndAlso p.EntityTypeDetail <> DistributionGroup)
            End If

        Else ''if room dl then show only Room Mailboxes
            ' The self-removal uses the same Find-and-Remove pattern; it removes something only if
            ' the room-mailbox query returned this list as a distlist.
            ReturnValue = Exchange2007.Standalone.GetExchangeEntitiesRoomMailboxesOnly(OrganizationId)
            If Not String.IsNullOrEmpty(DListId) Then
                ReturnValue.Remove(ReturnValue.Find(Function(p) p.EntityDBId = DListId And p.EntityType = "distlist"))
            End If
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Fills a picker with the organization's non-resource mailboxes, shown as "Name - email
    ''' (Mailbox)" with values of the form "MailboxID↝mailbox", which is the form AddDLMembers
    ''' splits on "↝". SkipSharedMailboxes drops rows whose MailboxType is exactly "Shared Mailbox".
    ''' Read errors are swallowed, and any items read before the error are still shown.
    ''' </summary>
    Public Shared Sub PopulateMailboxesForSignatures(ByRef UCSendAS As SelectableUserControl, ByVal OrganizationID As String, Optional ByVal SkipSharedMailboxes As Boolean = False)
        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim Items As New List(Of System.Web.UI.WebControls.ListItem)
        Try
            dr = Exchange2007.Standalone.GetNonResourceMailboxesByOrganizationID(OrganizationID)
            While dr.Read
                If SkipSharedMailboxes AndAlso dr("MailboxType") = "Shared Mailbox" Then
                    Continue While
                End If
                Dim Item As System.Web.UI.WebControls.ListItem = New System.Web.UI.WebControls.ListItem(dr("MailboxDisplayName") & " - " & dr("EmailAddress") & " (Mailbox)", dr("MailboxID") & "↝mailbox")
                Items.Add(Item)
            End While
            dr.Close()
        Catch
        Finally
            If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
        End Try
        ' The picker is filled outside the Try, so it is refreshed even when the query failed and
        ' the list is empty.
        UCSendAS.FillSelectable(Items, "", False, False)
    End Sub

    Public Shared Function GetAliasAndFwd(ByVal ForwardingEmailAddress As String, ByVal StoreAndForward As String, ByVal SemiColonSeparatedEmailAliases As String, ByVal CommaSeparatedValidDomains As String, ByVal OrganizationId As String, ByVal Cmd As SqlClient.SqlCommand) As String ''Call this function to get the combined format of all email aliases and forwarding emails so that they are ready to be saved in DB. It will filter out invalid aliases and forwarding emails as well.
        ''These email aliases and fwding email addresses are saved in a format like this : 1@abc.com;2@xyz.com↝2@xyz.com↝1
        ''in different columns of database table for processing when the job is created for saving these email aliases on actual exchange server
        Dim ReturnValue As String = ""
        ' Spaces are stripped from the domain list and it is wrapped in commas, so a lookup of
        ' ",domain," matches whole entries only; "x.com" does not match inside "mx.com". Both
        ' sides are lower-cased, so domain matching ignores case.
        CommaSeparatedValidDomains = CommaSeparatedValidDomains.Replace(" ", "")
        CommaSeparatedValidDomains = "," & CommaSeparatedValidDomains & ","
        If Not SemiColonSeparatedEmailAliases Is Nothing AndAlso Not SemiColonSeparatedEmailAliases.Trim() = "" Then
            ' ValidEMail starts with a single space, which stays at the front of the result. Blank
            ' alias input yields " ↝", so the alias part is never empty text.
            Dim ValidEMail As String = " "
            Dim aliases() As String = SemiColonSeparatedEmailAliases.Split(";")
            For Each alias1 As String In aliases
                Try
                    ' An alias without "@" throws on index 1 and is skipped by the catch, as is
                    ' any alias whose in-use check throws. The domain is taken from after the
                    ' first "@". The untrimmed alias is passed to CheckAliasInUse, while the
                    ' stored value is trimmed and lower-cased.
                    If CommaSeparatedValidDomains.ToLower.Contains("," & alias1.Trim.ToLower.Split("@")(1) & ",") Then
                        Dim result As String = Exchange2007.Common.CheckAliasInUse(OrganizationId, alias1, False, Cmd)
                        If (result = "") Then
                            ValidEMail += alias1.Trim.ToLower & ";"
                        End If
                    End If
                Catch ex As Exception
                    'ignore invalid email address
                End Try
            Next
            ValidEMail = ValidEMail.TrimEnd(";")
            ReturnValue = ValidEMail & "↝"
        Else
            ReturnValue = " ↝"
        End If
        If Not ForwardingEmailAddress Is Nothing AndAlso Not ForwardingEmailAddress.Trim() = "" Then
            Dim ValidEMail As String = ""
            Try
                If CommaSeparatedValidDomains.ToLower.Contains("," & ForwardingEmailAddress.Trim.ToLower.Split("@")(1) & ",") Then
                    ValidEMail = ForwardingEmailAddress.Trim.ToLower
                    ' A StoreAndForward of "yes", "true" or "1", in any case and with surrounding
                    ' spaces, gives flag 1. Anything else, including Nothing, gives 0.
                    If Not StoreAndForward Is Nothing AndAlso (StoreAndForward.Trim.ToLower = "yes" Or StoreAndForward.Trim.ToLower = "true" Or StoreAndForward.Trim().ToLower = "1") Then
                        ValidEMail += "↝1"
                    Else
                        ValidEMail += "↝0"
                    End If
                    ReturnValue += ValidEMail
                End If
            Catch ex As Exception
                'ignore any exception
            End Try
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Generates a downloadable profile package for one mailbox. It looks up the mailbox's name and
    ''' its server group member, picks the server address, writes profile, readme and registry files
    ''' into a per-mailbox temp folder, zips the folder and opens the download handler in a new
    ''' window. On failure the folder is deleted and the error is shown on the page, or rethrown
    ''' when there is no master page.
    ''' </summary>
    Public Shared Sub OutLookProfile(ByVal MailBoxId As String, ByVal OutLookVersion As String, ByVal Page As System.Web.UI.Page, ByVal CompanyId As String, ByVal SGMemberId As String, ByVal ADDomainId As String) ''Loggedin user s mailbox id
        Dim path As String = ""
        Dim registery As String = ""
        Dim dr As SqlClient.SqlDataReader
        Dim MemberServer As String = ""
        Dim MemberServerFQDN As String = ""
        Dim result As Boolean = True
        Dim mrvd As String = ""
        Dim providerid As String = "1"
        Try
            dr = Exchange2007.Standalone.GetMBDetail(MailBoxId)
            dr.Read()
            registery = dr("UserLDAPURL").ToString.Split(",")(0).Remove(0, 10)
            dr.Close()
            dr = Exchange2007.Standalone.GetExchangeServerGroupMember(SGMemberId)
            dr.Read()
            MemberServer = dr("ServerAlias")
            MemberServerFQDN = dr("CASExternalFQDN")
            providerid = dr("ProviderId")
            dr.Close()
            Dim oSGMember As New Exchange2007.Standalone.SGMember(SGMemberId, True)
            mrvd = Exchange2007.Standalone.GetRPCVirtualDirectoryFQDN(oSGMember, ADDomainId)
            ' GetRPCVirtualDirectoryFQDN returns "serverFQDN↝rest". The server part is split off
            ' and the rest goes to the profile generator as mrvd. If the text has no "↝",
            ' serverFQDN is the whole text and mrvd is left unchanged.
            Dim serverFQDN As String = mrvd.Split("↝")(0)
            mrvd = mrvd.Replace(serverFQDN & "↝", "")
            ' A non-empty CAS array FQDN takes precedence over the server FQDN. In either case the
            ' CASExternalFQDN read from the group member row is overwritten.
            Dim CASArrayFQDN As String = Exchange2007.Standalone.GetCASArrayFQDN(oSGMember, ADDomainId)
            ''If the CAS array is there then get the FQDN and that to create OL profile
            If CASArrayFQDN <> "" Then
                MemberServerFQDN = CASArrayFQDN
            Else
                MemberServerFQDN = serverFQDN
            End If
            ' The folder is reused between requests for the same mailbox. Existing files are
            ' deleted first, so a previous run's output is not packed into the new zip; subfolders
            ' are left alone.
            path = Utility.GetBaseFolderPath() & "cache\temp\" & "Setup-" & registery & "_" & MailBoxId
            If Not IO.Directory.Exists(path) Then
                IO.Directory.CreateDirectory(path)
            Else
                ''Directory exists delete all the files in it.
                Dim FarmsFiles As String() = IO.Directory.GetFiles(path)
                For Each FarmsFile As String In FarmsFiles
                    IO.File.Delete(FarmsFile)
                Next
            End If
            ' Order matters: the three generators write into the folder before CreateZipFile packs
            ' it. The session URL below points at a zip named after the folder, with ".zip", under
            ' Cache/Temp.
            Exchange2007.Common.OutlookProfileGenerator(registery, MemberServer, MemberServerFQDN, path, providerid, mrvd)
            Exchange2007.Common.ReadMeGenerator(path, registery)
            Exchange2007.Common.RegisteryFileGenerator(registery & "_" & MailBoxId, path, OutLookVersion)
            Exchange2007.Common.CreateZipFile(path)
        Catch ex As Exception
            result = False
            Try
                ' Cleanup errors are ignored, so the original error is the one reported.
                IO.Directory.Delete(path, True)
            Catch
            End Try
            If Not Page Is Nothing AndAlso Not Page.Master Is Nothing Then
                Helper.Msg_Error(Page.Master, ex.Message)
            Else
                ' Without a master page there is nowhere to show the message, so the exception
                ' goes to the caller.
                Throw ex
            End If
        End Try
        If result Then
            ' The zip path reaches the download page through the session key fileUrl, and the
            ' registered script opens DownloadHandler.ashx in a new window once the page renders.
            System.Web.HttpContext.Current.Session("fileUrl") = "~/Cache/Temp/" & "Setup-" & registery & "_" & MailBoxId & ".zip"
            Page.RegisterClientScriptBlock("downloader", "<script type='text/javascript' language='javascript'>window.open('" + Page.ResolveClientUrl("~/UserConfig/DownloadHandler.ashx") + "')</script>")
        End If
    End Sub
    ''' <summary>
    ''' Chooses the message for a failed email-address add. When the message is empty and an inner
    ''' exception exists, the inner message is checked instead. "is already present in the
    ''' collection" (any case), or a message containing both "EmailAddresses" and "already"
    ''' (case-sensitive), shows the duplicate-address text EN0012. Anything else shows the raw
    ''' message after EGN0000001.
    ''' </summary>
    Public Shared Sub HandleAddEmailAddressError(ByVal ex As Exception, ByVal Master As System.Web.UI.MasterPage)
        If ex.InnerException IsNot Nothing And ex.Message = String.Empty Then
            If ex.InnerException.Message.ToString.ToLower.Contains("is already present in the collection") Then
                Helper.Msg_Error(Master, Resources.Content.EGN0000001 & " " & Resources.Content.EN0012)
            Else
                Helper.Msg_Error(Master, Resources.Content.EGN0000001 & " " & ex.InnerException.ToString)
            End If
        ElseIf ex.Message.ToString.ToLower.Contains("is already present in the collection") Then
            Helper.Msg_Error(Master, Resources.Content.EGN0000001 & " " & Resources.Content.EN0012)
        ElseIf ex.Message.Contains("EmailAddresses") And ex.Message.Contains("already") Then
            Helper.Msg_Error(Master, Resources.Content.EGN0000001 & " " & Resources.Content.EN0012)
        Else
            Helper.Msg_Error(Master, Resources.Content.EGN0000001 & " " & ex.Message)
        End If
    End Sub

#Region "Resource-Check"

    ''' <summary>
    ''' Maps two known directory errors to text that names ExternalEmail, matching
    ''' case-insensitively. "active directory operation failed" with "already exists" gives Err123.
    ''' "the proxy address" with "already being used by" gives Err124. Any other error shows its own
    ''' message after EGN0000001.
    ''' </summary>
    Public Shared Sub HandleMailContactError(ByVal ex As Exception, ByVal master As System.Web.UI.MasterPage, ByVal ExternalEmail As String, ByVal PrimaryEmail As String)
        If ex.Message.ToString.ToLower.Contains("active directory operation failed") And ex.Message.ToString.ToLower.Contains("already exists") Then
            Helper.Msg_Error(master, Resources.Content.EGN0000001 & " " & ExternalEmail & " " & Resources.Content.Err123)
        ElseIf ex.Message.ToString.ToLower.Contains("the proxy address") And ex.Message.ToString.ToLower.Contains("already being used by") Then
            Helper.Msg_Error(master, Resources.Content.EGN0000001 & " " & ExternalEmail & " " & Resources.Content.Err124)
        Else
            Helper.Msg_Error(master, Resources.Content.EGN0000001 & " " & ex.Message)
        End If
    End Sub

    ''' <summary>
    ''' Reads the reseller's TotalQuota for a resource, shows or hides the matching input row and
    ''' returns the quota as text. With no textbox, exactly 1 enables the checkbox and shows the
    ''' row, and anything else disables it and hides the row. With a textbox, "-1" shows the row
    ''' and, on an add call, ticks the checkbox and clears and disables the textbox. Zero or less
    ''' hides the row and fills BlankQuantity; a positive value shows it.
    ''' </summary>
    Public Shared Function CheckResellerAllocation(ByVal CompanyId As String, ByVal IsAddCall As Boolean, ByVal ResourceInternalID As String, ByVal PackageTypeId As String, ByVal CB As System.Web.UI.WebControls.CheckBox, ByVal TB As System.Web.UI.WebControls.TextBox, ByVal TRowControl As System.Web.UI.HtmlControls.HtmlGenericControl, ByVal TBLControl As System.Web.UI.HtmlControls.HtmlGenericControl, ByVal BlankQuantity As String, ByVal ProviderID As String, ByVal MailboxResourceInternalId As String) As String
        Dim TotalQuota As String = "0"
        Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Subscriptions.GetResellerAllocation(CompanyId, ResourceInternalID, PackageTypeId, ProviderID, MailboxResourceInternalId)
            dr.Read()
            ' TotalQuota stays a string but is compared with both numbers and text, relying on
            ' late-bound conversions such as "1" = 1 and "0" <= 0. Only the first row is read, and
            ' Read is not checked, so a missing row throws to the caller.
            TotalQuota = dr("TotalQuota")
            dr.Close()
            ' A missing checkbox is replaced by a new, detached one so the later property sets
            ' need no null checks. Because CB is passed ByVal, those settings never reach the
            ' page.
            If CB Is Nothing Then
                CB = New System.Web.UI.WebControls.CheckBox
            End If
            If TB Is Nothing Then
                If TotalQuota = 1 Then
                    CB.Enabled = True
                    ' When TRowControl is Nothing, TBLControl is used instead, so callers must
                    ' pass at least one of the two. The shown state is the literal value "''" and
                    ' the hidden state is "none".
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "''")
                    Else
                        TRowControl.Style.Add("display", "''")
                    End If
                Else
                    CB.Enabled = False
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "none")
                    Else
                        TRowControl.Style.Add("display", "none")
                    End If
                End If
            Else
                ' "-1" is tested as text before the numeric "<= 0" test, because -1 would
                ' otherwise fall into the hidden branch.
                If TotalQuota = "-1" Then
                    If IsAddCall Then
                        CB.Enabled = True
                        CB.Checked = True
                        TB.Enabled = False
                        TB.Text = ""
                    End If
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "''")
                    Else
                        TRowControl.Style.Add("display", "''")
                    End If
                ElseIf TotalQuota <= 0 Then
                    CB.Checked = False
                    CB.Enabled = False
                    TB.Enabled = True
                    TB.Text = BlankQuantity
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "none")
                    Else
                        TRowControl.Style.Add("display", "none")
                    End If
                Else
                    CB.Enabled = False
                    CB.Checked = False
                    TB.Enabled = True
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "''")
                    Else
                        TRowControl.Style.Add("display", "''")
                    End If
                End If
            End If
        Catch ex As Exception
            ' The catch only rethrows, so reader and quota errors reach the caller unchanged.
            Throw
        End Try
        Return TotalQuota
    End Function

    ''' <summary>
    ''' Overload with IsCCCResource. For such resources only TRowControl is toggled: "-1" or a
    ''' positive quota shows it, zero or less hides it, and the checkbox and textbox are left
    ''' untouched. Otherwise it follows the first overload, except that the "-1" case with a textbox
    ''' only shows the row without changing the checkbox or textbox.
    ''' </summary>
    Public Shared Function CheckResellerAllocation(ByVal CompanyId As String, ByVal IsCCCResource As Boolean, ByVal ResourceInternalID As String, ByVal PackageTypeId As String, ByVal CB As System.Web.UI.WebControls.CheckBox, ByVal TB As System.Web.UI.WebControls.TextBox, ByVal TRowControl As System.Web.UI.HtmlControls.HtmlGenericControl, ByVal TBLControl As System.Web.UI.HtmlControls.HtmlGenericControl, ByVal BlankQuantity As String, ByVal DisplayRowControl As System.Web.UI.HtmlControls.HtmlTableRow, ByVal ProviderID As String, ByVal MailboxResourceInternalId As String) As String
        Dim TotalQuota As String = "0"
        Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Subscriptions.GetResellerAllocation(CompanyId, ResourceInternalID, PackageTypeId, ProviderID, MailboxResourceInternalId)
            dr.Read()
            TotalQuota = dr("TotalQuota")
            dr.Close()
            If CB Is Nothing Then
                CB = New System.Web.UI.WebControls.CheckBox
            End If
            If DisplayRowControl Is Nothing Then
                DisplayRowControl = New System.Web.UI.HtmlControls.HtmlTableRow
            End If
            If IsCCCResource Then
                ' In the IsCCCResource branch TRowControl must not be Nothing, because there is no
                ' TBLControl fallback here.
                If TotalQuota = "-1" Then
                    TRowControl.Style.Add("display", "''")
                ElseIf TotalQuota <= 0 Then
                    TRowControl.Style.Add("display", "none")
                Else
                    TRowControl.Style.Add("display", "''")
                End If
            Else
                If TB Is Nothing Then
                    If TotalQuota = 1 Then
                        CB.Enabled = True
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "''")
                        Else
                            TRowControl.Style.Add("display", "''")
                            TRowControl.Style.Add("display", "''")
                        End If
                    Else
                        CB.Enabled = False
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "none")
                        Else
                            TRowControl.Style.Add("display", "none")
                            TRowControl.Style.Add("display", "none")
                        End If
                    End If
                Else
                    If CB Is Nothing Then
                        CB = New System.Web.UI.WebControls.CheckBox
                    End If
                    If TotalQuota = "-1" Then
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "''")
                        Else
                            TRowControl.Style.Add("display", "''")
                            TRowControl.Style.Add("display", "''")
                        End If
                    ElseIf TotalQuota <= 0 Then
                        CB.Checked = False
                        CB.Enabled = False
                        TB.Enabled = True
                        TB.Text = BlankQuantity
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "none")
                        Else
                            TRowControl.Style.Add("display", "none")
                            TRowControl.Style.Add("display", "none")
                        End If
                    Else
                        CB.Enabled = False
                        CB.Checked = False
                        TB.Enabled = True
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "''")
                        Else
                            TRowControl.Style.Add("display", "''")
                            TRowControl.Style.Add("display", "''")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return TotalQuota
    End Function

    ''' <summary>
    ''' Overload taking an HtmlTable as the fallback container and no add or CCC flags. With a
    ''' textbox, "-1" only shows the row, zero or less hides it and sets the textbox to 0 rather
    ''' than BlankQuantity, and a positive quota shows it with the textbox enabled. The checkbox is
    ''' touched only in the no-textbox case.
    ''' </summary>
    Public Shared Function CheckResellerAllocation(ByVal CompanyId As String, ByVal ResourceInternalID As String, ByVal PackageTypeId As String, ByVal CB As System.Web.UI.WebControls.CheckBox, ByVal TB As System.Web.UI.WebControls.TextBox, ByVal TRowControl As System.Web.UI.HtmlControls.HtmlGenericControl, ByVal TBLControl As System.Web.UI.HtmlControls.HtmlTable, ByVal BlankQuantity As String, ByVal ProviderID As String, ByVal MailboxResourceInternalId As String) As String
        Dim TotalQuota As String = "0"
        Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Subscriptions.GetResellerAllocation(CompanyId, ResourceInternalID, PackageTypeId, ProviderID, MailboxResourceInternalId)
            dr.Read()
            TotalQuota = dr("TotalQuota")
            dr.Close()
            If CB Is Nothing Then
                CB = New System.Web.UI.WebControls.CheckBox
            End If
            If TB Is Nothing Then
                If TotalQuota = 1 Then
                    CB.Enabled = True
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "''")
                    Else
                        TRowControl.Style.Add("display", "''")
                    End If
                Else
                    CB.Enabled = False
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "none")
                    Else
                        TRowControl.Style.Add("display", "none")
                    End If
                End If
            Else
                If TotalQuota = "-1" Then
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "''")
                    Else
                        TRowControl.Style.Add("display", "''")
                    End If
                ElseIf TotalQuota <= 0 Then
                    TB.Enabled = True
                    TB.Text = 0
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "none")
                    Else
                        TRowControl.Style.Add("display", "none")
                    End If
                Else
                    TB.Enabled = True
                    If TRowControl Is Nothing Then
                        TBLControl.Style.Add("display", "''")
                    Else
                        TRowControl.Style.Add("display", "''")
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return TotalQuota
    End Function
    ''' <summary>
    ''' Overload that adds DisplayRowControl to the CCC switch. For CCC resources only
    ''' DisplayRowControl is shown or hidden. Otherwise TRowControl and DisplayRowControl are set
    ''' together, or TBLControl alone when TRowControl is Nothing. A missing DisplayRowControl is
    ''' replaced by a detached row, so those calls need no null check.
    ''' </summary>
    Public Shared Function CheckResellerAllocation(ByVal CompanyId As String, ByVal IsCCCResource As Boolean, ByVal IsDummy As Boolean, ByVal ResourceInternalID As String, ByVal PackageTypeId As String, ByVal CB As System.Web.UI.WebControls.CheckBox, ByVal TB As System.Web.UI.WebControls.TextBox, ByVal TRowControl As System.Web.UI.HtmlControls.HtmlGenericControl, ByVal TBLControl As System.Web.UI.HtmlControls.HtmlTable, ByVal BlankQuantity As String, ByVal DisplayRowControl As System.Web.UI.HtmlControls.HtmlTableRow, ByVal ProviderID As String, ByVal MailboxResourceInternalId As String) As String
        Dim TotalQuota As String = "0"
        Try
            Dim dr As System.Data.SqlClient.SqlDataReader = Subscriptions.GetResellerAllocation(CompanyId, ResourceInternalID, PackageTypeId, ProviderID, MailboxResourceInternalId)
            dr.Read()
            TotalQuota = dr("TotalQuota")
            dr.Close()
            If CB Is Nothing Then
                CB = New System.Web.UI.WebControls.CheckBox
            End If
            If DisplayRowControl Is Nothing Then
                DisplayRowControl = New System.Web.UI.HtmlControls.HtmlTableRow
            End If
            If IsCCCResource Then
                If TotalQuota = "-1" Then
                    DisplayRowControl.Style.Add("display", "''")
                ElseIf TotalQuota <= 0 Then
                    DisplayRowControl.Style.Add("display", "none")
                Else
                    DisplayRowControl.Style.Add("display", "''")
                End If
            Else
                If TB Is Nothing Then
                    If TotalQuota = 1 Then
                        CB.Enabled = True
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "''")
                        Else
                            TRowControl.Style.Add("display", "''")
                            DisplayRowControl.Style.Add("display", "''")
                        End If
                    Else
                        CB.Enabled = False
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "none")
                        Else
                            TRowControl.Style.Add("display", "none")
                            DisplayRowControl.Style.Add("display", "none")
                        End If
                    End If
                Else
                    If TotalQuota = "-1" Then
                        TB.Enabled = True
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "''")
                        Else
                            TRowControl.Style.Add("display", "''")
                            DisplayRowControl.Style.Add("display", "''")
                        End If
                    ElseIf TotalQuota <= 0 Then
                        TB.Enabled = True
                        TB.Text = 0
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "none")
                        Else
                            TRowControl.Style.Add("display", "none")
                            DisplayRowControl.Style.Add("display", "none")
                        End If
                    Else
                        TB.Enabled = True
                        If TRowControl Is Nothing Then
                            TBLControl.Style.Add("display", "''")
                        Else
                            TRowControl.Style.Add("display", "''")
                            DisplayRowControl.Style.Add("display", "''")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return TotalQuota
    End Function

#End Region

    ''' <summary>
    ''' Used to swap package indexes between packages
    ''' </summary>
    ''' <param name="Grid"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdatePackageIndexes(ByVal Grid As System.Web.UI.WebControls.GridView, ByVal IsAddOn As Boolean, ByVal IsTLD As Boolean)
        ' Writes the display order typed into each grid row back to its package in a single
        ' transaction, so either every row is saved or none is. Rows without the TxBx_ROrder
        ' textbox are skipped, and a blank entry saves as "0". Add-on packages are written with
        ' the final argument 2 and other packages with 1. When IsTLD is set and IsAddOn is not,
        ' nothing is written and only an empty commit runs.
        Dim con As SqlClient.SqlConnection
        Dim trans As SqlClient.SqlTransaction
        Try
            con = General.GetConnection()
            con.Open()
            trans = con.BeginTransaction
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = con
                .Transaction = trans
            End With

            ' Each row needs the HF_PackageId hidden field alongside the textbox, because its
            ' value is the package id.
            For Each gvr As System.Web.UI.WebControls.GridViewRow In Grid.Rows
                Dim hfsp As System.Web.UI.WebControls.HiddenField = gvr.FindControl("HF_PackageId")
                Dim Text As System.Web.UI.WebControls.TextBox = gvr.FindControl("TxBx_ROrder")
                If Not Text Is Nothing Then
                    Dim Index As String = IIf(String.IsNullOrEmpty(Text.Text.Trim), "0", Text.Text.Trim)
                    If IsAddOn Then
                        Products.UpdatePackageDisplayIndex(cmd, hfsp.Value, Index, 2)
                    Else
                        If Not IsTLD Then
                            Products.UpdatePackageDisplayIndex(cmd, hfsp.Value, Index, 1)
                        End If
                    End If
                End If
            Next
            ' The commit happens only after every row is written. Any failure rolls back the whole
            ' batch and is rethrown, and the connection is closed in every case.
            trans.Commit()

        Catch ex As DBConcurrencyException
            ' The rollback is skipped when the failure happened before BeginTransaction returned.
            If Not trans Is Nothing Then trans.Rollback()
            Throw
        Catch ex As Exception
            If Not trans Is Nothing Then trans.Rollback()
            Throw
        Finally
            General.CloseConnection(con)
        End Try

    End Sub

    ''' <summary>
    ''' Swap indexes of products
    ''' </summary>
    ''' <param name="IDs"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdatePackageIndexes(ByVal IDs As String, ByVal IsAddOn As Boolean, ByVal IsTLD As Boolean)
        ' Same as the grid overload, but reads "PackageId|Index" pairs from a comma-separated
        ' string. For example, "12|3,15|" sets package 12 to 3 and package 15 to "0". An entry
        ' without "|" throws on index 1, which rolls back the pairs already written.
        Dim con As SqlClient.SqlConnection
        Dim trans As SqlClient.SqlTransaction
        Try
            con = General.GetConnection()
            con.Open()
            trans = con.BeginTransaction
            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = con
                .Transaction = trans
            End With

            For Each IndexSet As String In IDs.Split(",")
                Dim PackageId As String = IndexSet.Split("|")(0)
                Dim Index As String = IndexSet.Split("|")(1)
                If Not Index Is Nothing Then
                    Index = IIf(String.IsNullOrEmpty(Index), "0", Index)
                    If IsAddOn Then
                        Products.UpdatePackageDisplayIndex(cmd, PackageId, Index, 2)
                    Else
                        If Not IsTLD Then
                            Products.UpdatePackageDisplayIndex(cmd, PackageId, Index, 1)
                        End If
                    End If
                End If
            Next
            trans.Commit()

        Catch ex As DBConcurrencyException
            If Not trans Is Nothing Then trans.Rollback()
            Throw
        Catch ex As Exception
            If Not trans Is Nothing Then trans.Rollback()
            Throw
        Finally
            General.CloseConnection(con)
        End Try
    End Sub

    ''' <summary>
    ''' Throws one exception listing every item whose value is selected in both the full-access-on
    ''' and full-access-off lists, one strItemExistsInBoth line per item joined with "&lt;br/&gt;",
    ''' so the page can show all conflicts at once. Values are compared case-sensitively. Exit For
    ''' stops scanning the off list after the first match for each on item. Example: on {A, B} and
    ''' off {B, C} give a single line for B.
    ''' </summary>
    Public Shared Sub VerifyItemDuplicationForFullAccess(ByVal SelectedValuesAMAPON As System.Web.UI.WebControls.ListItemCollection, ByVal SelectedValuesAMAPOFF As System.Web.UI.WebControls.ListItemCollection)
        Dim ErrorMessage As String = String.Empty
        For Each itemOn As System.Web.UI.WebControls.ListItem In SelectedValuesAMAPON
            For Each itemOff As System.Web.UI.WebControls.ListItem In SelectedValuesAMAPOFF
                If itemOn.Value.Equals(itemOff.Value) Then
                    ErrorMessage += Resources.Content.strItemExistsInBoth.Replace("%item%", itemOn.Text) & "<br/>"
                    Exit For
                End If
            Next
        Next
        If Not String.IsNullOrEmpty(ErrorMessage) Then Throw New Exception(ErrorMessage)
    End Sub

#Region " PST "

    ''' <summary>
    ''' Sets up the PST export panel for one mailbox. If an export job (action type 53) exists, the
    ''' update panel shows its bad-item limit, download address, job id and status. The status comes
    ''' from the PST files table when the job is there, and from the job table otherwise. When there
    ''' is no job, or its job-table status is not Running, Pending or Waiting, the add panel is
    ''' shown with defaults instead.
    ''' </summary>
    Public Shared Sub ExportPST(mailboxId As String, Btn_ResumePSTJob As System.Web.UI.WebControls.LinkButton, Btn_SuspendPSTJob As System.Web.UI.WebControls.LinkButton, TxBx_EmailaddressforPSTdownloadlink As System.Web.UI.WebControls.TextBox, Div_AddPST As System.Web.UI.HtmlControls.HtmlControl, Div_UpdatePST As System.Web.UI.HtmlControls.HtmlControl, Literal33 As System.Web.UI.WebControls.Literal, Lbl_EmailaddressforPSTdownloadlink As System.Web.UI.WebControls.Literal, HF_JobID As System.Web.UI.WebControls.HiddenField, Btn_CancelPSTJob As System.Web.UI.WebControls.LinkButton, Btn_SavePST As System.Web.UI.WebControls.Button, Lbl_PSTJobStatus As System.Web.UI.WebControls.Literal, Lbl_StatusDetail As System.Web.UI.WebControls.Literal, Lbl_Mailbox As System.Web.UI.WebControls.Literal, BulkExport As Boolean, TxBx_BadItemLimit As System.Web.UI.WebControls.TextBox)
        Try
            Dim mailboxname As String = String.Empty
            Dim emailaddress As String = String.Empty
            Dim adUserId As String = String.Empty

            Using dr As SqlClient.SqlDataReader = Exchange2007.Standalone.GetMBDetail(mailboxId)
                dr.Read()
                mailboxname = dr("MailBoxDisplayName")
                emailaddress = dr("UPN")
                adUserId = dr("ADUserId")
                dr.Close()
            End Using

            ' For bulk exports, the user's alternate email replaces the UPN. That address is shown
            ' next to the mailbox name and prefilled as the download-link address.
            If BulkExport Then
                emailaddress = Exchange2007.Standalone.GetAlternateEmailofADUserByMBID(mailboxId).Trim()
            End If

            Dim jobStatus As String = String.Empty
            Dim jobStatus_Job As String = String.Empty
            Dim jobStatus_JobAsString As String = String.Empty
            Dim lastLogEntry As String = String.Empty
            Dim isSemiActiveJob As Boolean = False
            Btn_ResumePSTJob.Visible = False
            Btn_SuspendPSTJob.Visible = False
            TxBx_EmailaddressforPSTdownloadlink.Text = ""
            Try
                'Check if there is an active job in db...
                Using dr As SqlClient.SqlDataReader = Common.GetJobByAccountIdAndActionType(mailboxId, "53") 'PST Export: 53
                    dr.Read()

                    ' The update panel is shown as soon as a job row is found. The add panel may
                    ' be switched back on further down when the job is no longer active.
                    Div_AddPST.Style.Add("Display", "none")
                    Div_UpdatePST.Style.Add("Display", "''")

                    Literal33.Text = mailboxname & " -" & emailaddress
                    Lbl_EmailaddressforPSTdownloadlink.Text = dr("Comments").ToString.Split("↝")(1)
                    TxBx_BadItemLimit.Text = dr("Comments").ToString.Split("↝")(0)
                    HF_JobID.Value = dr("JobId").ToString()
                    jobStatus = dr("StatusId")
                    lastLogEntry = dr("LastLogEntry")
                    Btn_CancelPSTJob.Enabled = True
                    Btn_SavePST.Visible = False

                    dr.Close()
                End Using

                'Look for PST dowload link job in ExchangePSTFiles Table, if found get its status and cancellation type...
                Dim foundJobInPSTTable As Boolean = False
                ' An exception whose text contains "No records found" means the job has no
                ' PST-table row, and the status then comes from the job table. Any other exception
                ' ends the whole lookup.
                Try
                    Dim dt As DataTable = Exchange2007.Standalone.GetPSTJobByJobId(HF_JobID.Value)
                    If dt.Rows.Count > 0 Then
                        foundJobInPSTTable = True
                        jobStatus_Job = dt.Rows(0).Item("Status")
                        jobStatus_JobAsString = dt.Rows(0).Item("StatusComments")

                    End If

                Catch ex As Exception
                    If ex.ToString.Contains("No records found") Then
                        foundJobInPSTTable = False
                    Else
                        Throw ex
                    End If
                End Try

                ' The PST-table status is an integer mapped to MailboxPSTJobStatus, and its enum
                ' name is the resource key for the label text. Suspended or Cancelled jobs offer
                ' Resume; every other status offers Suspend.
                If foundJobInPSTTable Then 'Set its status...
                    Dim iStatusValue As Integer = jobStatus_Job
                    Dim mbpstjob As Constants.MailboxPSTJobStatus = iStatusValue
                    Lbl_PSTJobStatus.Text = Resources.Content.ResourceManager.GetString(mbpstjob.ToString)
                    Lbl_StatusDetail.Text = jobStatus_JobAsString
                    If mbpstjob = Constants.MailboxPSTJobStatus.Suspended Or mbpstjob = Constants.MailboxPSTJobStatus.Cancelled Then
                        Btn_ResumePSTJob.Visible = True
                    Else
                        Btn_SuspendPSTJob.Visible = True
                    End If
                End If

                ' The detail label always ends up with the job table's last log entry, replacing
                ' any StatusComments value set above.
                Lbl_StatusDetail.Text = lastLogEntry 'Provide status details either from job table or from PST file table...

                'Set the job stuts either from job table or from PST file table...
                If foundJobInPSTTable Then
                    Dim pstJobStatustmp As Constants.MailboxPSTJobStatus = jobStatus_Job
                    Lbl_PSTJobStatus.Text = Resources.Content.ResourceManager.GetString(pstJobStatustmp.ToString)
                Else
                    Dim iStatusValue As Integer = jobStatus
                    Dim grouperationstatus As Constants.GroupOperationStatus = iStatusValue
                    Lbl_PSTJobStatus.Text = Resources.Content.ResourceManager.GetString(grouperationstatus.ToString)
                End If


                ' Only the job-table status decides whether the job still counts as active; the
                ' PST-table status is used only for display.
                If jobStatus = Constants.GroupOperationStatus.Running Or jobStatus = Constants.GroupOperationStatus.Pending Or jobStatus = Constants.GroupOperationStatus.Waiting Then
                    isSemiActiveJob = True
                End If
            Catch ex As Exception
                ' "No records found" from the job lookup means there is no job. The add panel
                ' below is then shown, because isSemiActiveJob stays False.
                If ex.ToString.Contains("No records found") Then
                    'Do nothing
                Else
                    Throw ex
                End If
            End Try

            ' Defaults for a new export: a bad-item limit of 0, with the mailbox's address (or the
            ' alternate address for bulk exports) as the download recipient.
            If Not isSemiActiveJob Then
                'create job...
                Div_AddPST.Style.Add("Display", "''")
                Div_UpdatePST.Style.Add("Display", "none")
                Btn_SavePST.Visible = True
                Lbl_Mailbox.Text = mailboxname & " -" & emailaddress
                TxBx_EmailaddressforPSTdownloadlink.Text = emailaddress
                TxBx_BadItemLimit.Text = "0"

            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Queues a PST export job (action 53) for a mailbox and records ActionData on it. The job data
    ''' packs the bad-item limit and the recipient list as "limit↝emails". The mailbox's name, UPN,
    ''' organization and id are read from its record. Success and failure are both audited; audit
    ''' errors are swallowed, and the main error is rethrown to the caller.
    ''' </summary>
    Public Shared Sub SaveExportPST(TxBx_BadItemLimitText As String, TxBx_EmailaddressforPSTdownloadlinkText As String, HF_MailboxID As String, CompanyId As String, CustomerId As String, ActionBy As String, Lbl_MailboxText As String, AuditAccount As String, ExchHostingId As String, Optional ActionData As String = "Normal")
        Try
            Dim MailboxDisplayName As String
            Dim MailboxUPN As String
            Dim OrganizationId As String
            Dim MailboxID As String
            Dim ComPassingData As String = String.Empty


            ComPassingData = TxBx_BadItemLimitText & "↝" & TxBx_EmailaddressforPSTdownloadlinkText.Trim.TrimEnd(",").Replace(" ", "").ToString

            Using dr As SqlClient.SqlDataReader = Exchange2007.Standalone.GetMBDetail(HF_MailboxID)
                dr.Read()
                MailboxDisplayName = dr("MailBoxDisplayName")
                MailboxUPN = dr("UPN")
                OrganizationId = dr("OrganizationID")
                MailboxID = dr("MailboxID")
                dr.Close()
            End Using

            Dim EventAuditTitle As String = "Export PST for mailbox [" & MailboxDisplayName & " - " & MailboxUPN & "]"


            ' The return value identifies the new job, and the next call uses it to attach
            ' ActionData, which is "Normal" by default.
            Dim strResult2 As String = Exchange2007.Standalone.Insert_ExchangeGroupJobs(EventAuditTitle, CompanyId, CustomerId, ExchHostingId, OrganizationId, MailboxID, 53, DateTime.Now, ActionBy, ComPassingData, Constants.ExchangeGroupActionsAccountType.User, "[" & MailboxDisplayName & " - " & MailboxUPN & "]")

            Exchange2007.Standalone.UpdatExchangeGroupJobActionData(Nothing, strResult2, ActionData)
            Try
                Dim EventAuditMessage As String
                Dim EventAuditNotes As String
                EventAuditMessage = "Export PST job for mailbox [" & MailboxDisplayName & " - " & MailboxUPN & "] added successfully. Parameters : Emails = " & TxBx_EmailaddressforPSTdownloadlinkText
                EventAuditNotes = "Export PST job for mailbox [" & MailboxDisplayName & " - " & MailboxUPN & "] added successfully. Parameters: Emails=" & TxBx_EmailaddressforPSTdownloadlinkText
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.ExportPSTJob, EventAuditMessage, EventAuditNotes, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch
            End Try

        Catch ex As Exception
            Try
                Dim EventAuditTitle As String
                Dim EventAuditNotes As String
                EventAuditTitle = "Error while adding Export PST job for mailbox " & Lbl_MailboxText & ". ExceptionDetails: " & ex.Message & " Parameters: Emails=" & TxBx_EmailaddressforPSTdownloadlinkText
                EventAuditNotes = "Error while adding Export PST job for mailbox " & Lbl_MailboxText & ". ExceptionDetails: " & ex.Message & " Parameters: Emails=" & TxBx_EmailaddressforPSTdownloadlinkText
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.ExportPSTJob, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch
            End Try
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Cancels an export job for a known mailbox. It reads the mailbox's UPN and name, calls
    ''' CancelMailboxPstExportJob and writes a success audit naming the addresses from
    ''' Lbl_EmailaddressforPSTdownloadlinkText. On failure it audits with
    ''' TxBx_EmailaddressforPSTdownloadlinkText instead and rethrows; the outer Try only rethrows
    ''' again.
    ''' </summary>
    Public Shared Sub CancelPSTJob(JobID As String, MailboxID As String, AuditAccount As String, Lbl_EmailaddressforPSTdownloadlinkText As String, TxBx_EmailaddressforPSTdownloadlinkText As String)
        Try
            Dim upn As String = String.Empty
            Try
                Dim EventAuditTitleMain As String
                Using dr As SqlClient.SqlDataReader = Exchange2007.Standalone.GetMBDetail(MailboxID)
                    dr.Read()
                    EventAuditTitleMain = "Export PST job for mailbox [" & dr("MailBoxDisplayName") & " - " & dr("UPN") & "]"
                    upn = dr("UPN")
                    dr.Close()
                End Using


                ' The UPN has to be read before this call because the cancel request is made with
                ' it.
                Exchange2007.Standalone.CancelMailboxPstExportJob(JobID, upn, AuditAccount, "Mailbox Export PST job is cancelled", True)
                Try
                    Dim EventAuditTitle As String = EventAuditTitleMain & " cancelled successfully. Parameters: Emails=" & Lbl_EmailaddressforPSTdownloadlinkText
                    Dim EventAuditNotes As String
                    EventAuditNotes = EventAuditTitleMain & " cancelled successfully. Parameters: Emails=" & Lbl_EmailaddressforPSTdownloadlinkText
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.CancelPSTJob, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, AuditAccount, Nothing)
                Catch
                End Try
            Catch ex As Exception
                Try
                    Dim EventAuditTitle As String
                    Dim EventAuditNotes As String
                    EventAuditTitle = "Error while canceling Mailbox Export PST job. ExceptionDetails: " & ex.Message & " Parameters: Emails=" & TxBx_EmailaddressforPSTdownloadlinkText
                    EventAuditNotes = "Error while canceling Mailbox Export PST job. ExceptionDetails: " & ex.Message & " Parameters: Emails=" & TxBx_EmailaddressforPSTdownloadlinkText
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.CancelPSTJob, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, AuditAccount, Nothing)
                Catch
                End Try
                Throw ex
            End Try
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Resumes a PST job. It reads the job's server group member and mailbox from the PST table,
    ''' gets the mailbox's UPN, runs ProcessJobs for the job, then re-reads its status. Only when
    ''' that status is not Running, Completed or Completed_with_errors does it resume the export
    ''' (type 53) or import (type 63) request and run ProcessJobs again. Otherwise it throws with
    ''' the status name.
    ''' </summary>
    Public Shared Sub ResumePSTJob(ByVal JobID As String)
        Try
            Dim MemberServer As String = String.Empty
            Dim MailboxId As String = String.Empty
            Dim dt As DataTable = Exchange2007.Standalone.GetPSTJobByJobId(JobID)
            MemberServer = dt.Rows(0).Item("SGMemberId")
            MailboxId = dt.Rows(0).Item("MailboxId")
            Dim MemberServerUPN As String
            Using dr As SqlClient.SqlDataReader = Exchange2007.Standalone.GetMBDetail(MailboxId)
                dr.Read()
                MemberServerUPN = dr("UPN")
                dr.Close()
            End Using

            BusinessObjects.ExchangeJobHandler.ProcessJobs(JobID, True)

            Dim newdt As DataTable = Exchange2007.Standalone.GetPSTJobByJobId(JobID)
            ' Enum.Parse accepts the stored Status as either a member name or its number as text;
            ' any other value throws.
            Dim StatusKey As Constants.MailboxPSTJobStatus = System.Enum.Parse(GetType(Constants.MailboxPSTJobStatus), newdt.Rows(0).Item("Status"))
            If Not StatusKey = Constants.MailboxPSTJobStatus.Running And Not StatusKey = Constants.MailboxPSTJobStatus.Completed And Not StatusKey = Constants.MailboxPSTJobStatus.Completed_with_errors Then
                ' Any other job type skips the resume call but still runs ProcessJobs a second
                ' time.
                If newdt.Rows(0).Item("JobType") = 53 Then
                    Exchange2007.Standalone.ResumeMailboxExportRequest(MemberServer, JobID, MemberServerUPN)
                ElseIf newdt.Rows(0).Item("JobType") = 63 Then
                    Exchange2007.Standalone.ResumeMailboxImportRequest(MemberServer, JobID, MemberServerUPN)
                End If
                BusinessObjects.ExchangeJobHandler.ProcessJobs(JobID, True)
            Else
                Throw New Exception("Cannot resume job, job is " & StatusKey.ToString())
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Suspends a PST job the same way ResumePSTJob resumes one: read, process, re-read, then
    ''' suspend the export (53) or import (63) request. It refuses when the status is already
    ''' Suspended, Running, Completed or Completed_with_errors, so a running job is rejected here
    ''' too.
    ''' </summary>
    Public Shared Sub SuspendPSTJob(ByVal JobID As String)
        Try
            Dim MemberServer As String = String.Empty
            Dim status As String = String.Empty
            Dim MemberServerUPN As String
            Dim MailboxJobIdentity As String = "J" & JobID.ToString().Replace("-", "")
            Dim MailboxId As String = String.Empty
            Dim dt As DataTable = Exchange2007.Standalone.GetPSTJobByJobId(JobID)
            MemberServer = dt.Rows(0).Item("SGMemberId")
            status = dt.Rows(0).Item("Status")
            MailboxId = dt.Rows(0).Item("MailboxId")
            Using dr As SqlClient.SqlDataReader = Exchange2007.Standalone.GetMBDetail(MailboxId)
                dr.Read()
                MemberServerUPN = dr("UPN")
                dr.Close()
            End Using

            BusinessObjects.ExchangeJobHandler.ProcessJobs(JobID, True)
            Dim newdt As DataTable = Exchange2007.Standalone.GetPSTJobByJobId(JobID)
            Dim StatusKey As Constants.MailboxPSTJobStatus = System.Enum.Parse(GetType(Constants.MailboxPSTJobStatus), newdt.Rows(0).Item("Status"))
            If Not StatusKey = Constants.MailboxPSTJobStatus.Suspended And Not StatusKey = Constants.MailboxPSTJobStatus.Running And Not StatusKey = Constants.MailboxPSTJobStatus.Completed And Not StatusKey = Constants.MailboxPSTJobStatus.Completed_with_errors Then
                If newdt.Rows(0).Item("JobType") = 53 Then
                    Exchange2007.Standalone.SuspendMailboxExportRequest(MemberServer, JobID, MemberServerUPN)
                ElseIf newdt.Rows(0).Item("JobType") = 63 Then
                    MailboxJobIdentity = JobID.ToString().Replace("-", "")
                    Exchange2007.Standalone.SuspendMailboxImportRequest(MemberServer, JobID, MemberServerUPN)
                End If
                BusinessObjects.ExchangeJobHandler.ProcessJobs(JobID, True)
            Else
                Throw New Exception("Cannot suspend job, job is " & StatusKey.ToString())
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Cancels an export or import job by id alone. A missing job ("no record" in the lookup error)
    ''' is logged as cancelled and the method returns quietly, while other lookup errors propagate.
    ''' For export jobs the mailbox's UPN is read and passed on; import jobs are cancelled with an
    ''' empty UPN and take their audit text from JobText. Then the PST quota usage record is deleted
    ''' and the cancellation is audited.
    ''' </summary>
    Public Shared Sub CancelPSTJob(JobID As String, AuditAccount As String)
        Dim upn As String = String.Empty
        Dim PSTJobDetail As String = String.Empty
        Dim dt As DataTable = Nothing
        Try
            dt = Exchange2007.Standalone.GetJob(JobID)
        Catch ex As Exception
            If ex.Message.ToLower.Contains("no record") Then
                Try
                    Dim EventAuditTitle As String
                    Dim EventAuditNotes As String
                    EventAuditTitle = JobID & " related to PST Import/Export cancelled successfully."
                    EventAuditNotes = EventAuditTitle
                    SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.CancelPSTJob, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, AuditAccount, Nothing)
                Catch
                End Try
            Else
                Throw
            End If
        End Try

        ' dt is Nothing only when the lookup failed with "no record", which was already handled
        ' above.
        If dt Is Nothing Then Exit Sub
        Try
            Dim mailboxId As String = String.Empty
            ' AccountId is read for every job type because the quota record below is deleted by
            ' it, even when no mailbox lookup happens.
            mailboxId = dt.Rows(0).Item("AccountId")
            'PST Export
            If dt.Rows(0).Item("ActionType") = 53 Then
                Using dr As SqlClient.SqlDataReader = Exchange2007.Standalone.GetMBDetail(mailboxId)
                    dr.Read()
                    PSTJobDetail = "Export PST job for mailbox [" & dr("MailBoxDisplayName") & " - " & dr("UPN") & "]"
                    upn = dr("UPN")

                    dr.Close()
                End Using
                Exchange2007.Standalone.CancelMailboxPstExportJob(JobID, upn, AuditAccount, "Mailbox Export PST job is cancelled", True)
                'PST Import
            ElseIf dt.Rows(0).Item("ActionType") = 63 Then
                Exchange2007.Standalone.CancelMailboxPstImportJob(JobID, upn, AuditAccount, "Mailbox Import PST job is cancelled", True)
                PSTJobDetail = dt.Rows(0).Item("JobText")
            End If

            Try
                ' Kind 1 is used for export jobs and 2 for every other action type. Errors here
                ' are ignored, so a missing quota record does not turn a completed cancellation
                ' into an error.
                Exchange2007.Standalone.Delete_PSTQuotaUsageRecord(mailboxId, If(dt.Rows(0).Item("ActionType") = 53, 1, 2))
            Catch
            End Try
            Try
                Dim EventAuditTitle As String = PSTJobDetail & " cancelled successfully."
                Dim EventAuditNotes As String
                EventAuditNotes = PSTJobDetail & " cancelled successfully."
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.CancelPSTJob, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch
            End Try
        Catch ex As Exception
            Try
                Dim EventAuditTitle As String = "Error while canceling Mailbox PST job. ExceptionDetails: " & ex.Message & ". Job: " & PSTJobDetail
                Dim EventAuditNotes As String = "Error while canceling Mailbox PST job. ExceptionDetails: " & ex.Message & ". Job: " & PSTJobDetail
                SystemSettings.InsertAuditLog(Date.Now, Constants.EventGroup.Exchange, Constants.EventItem.CancelPSTJob, EventAuditTitle, EventAuditNotes, Constants.ResponseType.Failed, AuditAccount, Nothing)
            Catch
            End Try
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' RemovePSTFile runs before RemovePSTJobById and neither call is guarded, so if removing the
    ''' file throws, the job record stays in place.
    ''' </summary>
    Public Shared Sub RemovePSTJob(JobId As String, AuditAccount As String)
        Exchange2007.Standalone.RemovePSTFile(JobId, AuditAccount, "Mailbox Export PST job is cancelled", True)
        Exchange2007.Standalone.RemovePSTJobById(JobId)
    End Sub
#End Region

#Region " Export Rights "

    ''' <summary>
    ''' Builds four permission sheets for export, keyed "Send_As", "Send_On_Behalf", "Full_Access"
    ''' and "Calendar_Permissions". Each section fetches rows, narrows them to the caller's customer
    ''' for customer logins, turns the numeric MemberType into its ExchangeGroupActionsAccountType
    ''' name, renames columns to localized headings and drops tenant columns by scope and role. A
    ''' "no record" failure gives that section the placeholder table; any other failure ends the
    ''' call.
    ''' </summary>
    Public Shared Function GetDataToExportMailboxPermissions(ByVal OrganizationId As String, _
                                                             Optional ByVal CompanyId As String = "0", _
                                                             Optional ByVal CustomerName As String = "", _
                                                             Optional ByVal OrganizationName As String = "", _
                                                             Optional ByVal DomainName As String = "", _
                                                             Optional ByVal UPN As String = "", _
                                                             Optional ByVal CustomerId As Integer = 0) As Dictionary(Of String, DataTable)
        Dim ReturnValue As New Dictionary(Of String, DataTable)
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim rowsFound As Boolean = False
        ' One placeholder with the localized headings is shared by every section that has no
        ' records. The same DataTable instance can therefore appear under several keys, and a
        ' change to one shows in all of them.
        Dim CustomEmptyDataTable As DataTable = New DataTable
        CustomEmptyDataTable.Columns.Add(Resources.Content.strMailbox)
        CustomEmptyDataTable.Columns.Add(Resources.Content.DGN1110617)
        CustomEmptyDataTable.Columns.Add(Resources.Content.GN0000622)
        CustomEmptyDataTable.Columns.Add(Resources.Content.UserOrGroup)
        CustomEmptyDataTable.Columns.Add(Resources.Content.UserOrGroupType)

        Try
            'SEND AS RIGHTS
            Dim SendAsPermissions As DataTable = Exchange2007.HMC40.GetSendAsPermissionsToExport(Nothing, OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
            Dim rowFilterResult As DataView = SendAsPermissions.DefaultView
            If Helper.IsLoggedInAsCustomer AndAlso CustomerId > 0 Then
                ' The filter compares CustomerId with a quoted number, for example "CustomerId =
                ' '12'". ToTable then copies only the matching rows, so the column changes below
                ' act on that copy.
                rowFilterResult.RowFilter = "CustomerId = '" & CustomerId & "'"
                SendAsPermissions = rowFilterResult.ToTable
            End If
            ' A new text column is needed because MemberType holds numbers. Each number is written
            ' into it as its ExchangeGroupActionsAccountType member name, and the numeric column
            ' is removed afterwards.
            SendAsPermissions.Columns.Add("Member Type")
            For Each row As DataRow In SendAsPermissions.Rows
                row("Member Type") = System.Enum.GetName(GetType(Constants.ExchangeGroupActionsAccountType), row("MemberType"))
            Next
            SendAsPermissions.Columns.Remove("MemberType")
            SendAsPermissions.Columns("Mailbox").ColumnName = Resources.Content.strMailbox
            SendAsPermissions.Columns("Member").ColumnName = Resources.Content.UserOrGroup
            SendAsPermissions.Columns("Permissions").ColumnName = Resources.Content.GN0000622
            SendAsPermissions.Columns("Member Type").ColumnName = Resources.Content.UserOrGroupType
            SendAsPermissions.Columns("MailboxType").ColumnName = Resources.Content.DGN1110617
            ' Any OrganizationId other than "0" drops all six tenant columns. With "0" they are
            ' kept, except that reseller and customer logins lose the company columns, and
            ' customer logins also lose the customer columns.
            If Not OrganizationId = "0" Then
                SendAsPermissions.Columns.Remove("Company")
                SendAsPermissions.Columns.Remove("Customer")
                SendAsPermissions.Columns.Remove("Organization")
                SendAsPermissions.Columns.Remove("CompanyId")
                SendAsPermissions.Columns.Remove("OwnerName")
                SendAsPermissions.Columns.Remove("CustomerId")
            Else
                If Helper.IsLoggedInAsCustomer OrElse Helper.IsLoggedInAsReseller Then
                    SendAsPermissions.Columns.Remove("Company")
                    SendAsPermissions.Columns.Remove("CompanyId")
                    SendAsPermissions.Columns.Remove("OwnerName")
                    If Helper.IsLoggedInAsCustomer Then
                        SendAsPermissions.Columns.Remove("Customer")
                        SendAsPermissions.Columns.Remove("CustomerId")
                    End If
                End If
            End If
            ' rowsFound turns True as soon as any section returns a table, even an empty filtered
            ' one; it stays False only when every section reported "no record".
            rowsFound = True
            ReturnValue.Add("Send_As", SendAsPermissions)
        Catch ex As Exception
            If ex.Message.ToLower().Contains("no record") Then
                ReturnValue.Add("Send_As", CustomEmptyDataTable)
            Else
                Throw ex
            End If
        End Try

        Try
            'SEND ON BEHALF RIGHTS
            Dim SendOnBehalfPermissions As DataTable = Exchange2007.HMC40.GetSendOnBehalfPermissionsToExport(Nothing, OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
            Dim rowFilterResult As DataView = Nothing
            rowFilterResult = SendOnBehalfPermissions.DefaultView
            If Helper.IsLoggedInAsCustomer AndAlso CustomerId > 0 Then
                rowFilterResult.RowFilter = "CustomerId = '" & CustomerId & "'"
                SendOnBehalfPermissions = rowFilterResult.ToTable
            End If
            SendOnBehalfPermissions.Columns.Add("Member Type")
            For Each row As DataRow In SendOnBehalfPermissions.Rows
                row("Member Type") = System.Enum.GetName(GetType(Constants.ExchangeGroupActionsAccountType), row("MemberType"))
            Next
            SendOnBehalfPermissions.Columns.Remove("MemberType")
            SendOnBehalfPermissions.Columns("Member").ColumnName = Resources.Content.UserOrGroup
            SendOnBehalfPermissions.Columns("Mailbox").ColumnName = Resources.Content.strMailbox
            SendOnBehalfPermissions.Columns("Permissions").ColumnName = Resources.Content.GN0000622
            SendOnBehalfPermissions.Columns("Member Type").ColumnName = Resources.Content.UserOrGroupType
            SendOnBehalfPermissions.Columns("MailboxType").ColumnName = Resources.Content.DGN1110617
            If Not OrganizationId = "0" Then
                SendOnBehalfPermissions.Columns.Remove("Company")
                SendOnBehalfPermissions.Columns.Remove("Customer")
                SendOnBehalfPermissions.Columns.Remove("Organization")
                SendOnBehalfPermissions.Columns.Remove("CompanyId")
                SendOnBehalfPermissions.Columns.Remove("OwnerName")
                SendOnBehalfPermissions.Columns.Remove("CustomerId")
            Else
                If Helper.IsLoggedInAsCustomer OrElse Helper.IsLoggedInAsReseller Then
                    SendOnBehalfPermissions.Columns.Remove("Company")
                    SendOnBehalfPermissions.Columns.Remove("CompanyId")
                    SendOnBehalfPermissions.Columns.Remove("OwnerName")
                    If Helper.IsLoggedInAsCustomer Then
                        SendOnBehalfPermissions.Columns.Remove("Customer")
                        SendOnBehalfPermissions.Columns.Remove("CustomerId")
                    End If
                End If
            End If
            rowsFound = True
            ReturnValue.Add("Send_On_Behalf", SendOnBehalfPermissions)
        Catch ex As Exception
            If ex.Message.ToLower().Contains("no record") Then
                ReturnValue.Add("Send_On_Behalf", CustomEmptyDataTable)
            Else
                Throw ex
            End If
        End Try


        Try
            'FULL ACCESS RIGHTS
            Dim FullAccessAllowPermissions As DataTable = Exchange2007.HMC40.GetFullAccessPermissionsToExport(Nothing, OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
            Dim rowFilterResult As DataView = Nothing
            rowFilterResult = FullAccessAllowPermissions.DefaultView

            If Helper.IsLoggedInAsCustomer AndAlso CustomerId > 0 Then
                rowFilterResult.RowFilter = "CustomerId = '" & CustomerId & "'"
                FullAccessAllowPermissions = rowFilterResult.ToTable
            End If

            FullAccessAllowPermissions.Columns.Add("Member Type")
            For Each row As DataRow In FullAccessAllowPermissions.Rows
                row("Member Type") = System.Enum.GetName(GetType(Constants.ExchangeGroupActionsAccountType), row("MemberType"))
            Next
            FullAccessAllowPermissions.Columns.Remove("MemberType")
            FullAccessAllowPermissions.Columns("Member").ColumnName = Resources.Content.UserOrGroup
            FullAccessAllowPermissions.Columns("Mailbox").ColumnName = Resources.Content.strMailbox
            FullAccessAllowPermissions.Columns("Permissions").ColumnName = Resources.Content.GN0000622
            FullAccessAllowPermissions.Columns("Member Type").ColumnName = Resources.Content.UserOrGroupType
            FullAccessAllowPermissions.Columns("MailboxType").ColumnName = Resources.Content.DGN1110617
            If Not OrganizationId = "0" Then
                FullAccessAllowPermissions.Columns.Remove("Company")
                FullAccessAllowPermissions.Columns.Remove("Customer")
                FullAccessAllowPermissions.Columns.Remove("Organization")
                FullAccessAllowPermissions.Columns.Remove("CustomerId")
                FullAccessAllowPermissions.Columns.Remove("CompanyId")
                FullAccessAllowPermissions.Columns.Remove("OwnerName")
            Else
                ' Unlike the other three sections, this one keeps CompanyId and OwnerName for
                ' customer and reseller logins.
                If Helper.IsLoggedInAsCustomer OrElse Helper.IsLoggedInAsReseller Then
                    FullAccessAllowPermissions.Columns.Remove("Company")
                    If Helper.IsLoggedInAsCustomer Then
                        FullAccessAllowPermissions.Columns.Remove("Customer")
                        FullAccessAllowPermissions.Columns.Remove("CustomerId")
                    End If
                End If
            End If
            rowsFound = True
            ReturnValue.Add("Full_Access", FullAccessAllowPermissions)
        Catch ex As Exception
            If ex.Message.ToLower().Contains("no record") Then
                ReturnValue.Add("Full_Access", CustomEmptyDataTable)
            Else
                Throw ex
            End If
        End Try

        Try
            'CALENDAR PERMISSIONS
            Dim CalendarPermissions As DataTable = Exchange2007.HMC40.GetCalendarPermissionsToExport(Nothing, OrganizationId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
            Dim rowFilterResult As DataView = Nothing
            rowFilterResult = CalendarPermissions.DefaultView
            If Helper.IsLoggedInAsCustomer AndAlso CustomerId > 0 Then
                rowFilterResult.RowFilter = "CustomerId = '" & CustomerId & "'"
                CalendarPermissions = rowFilterResult.ToTable
            End If
            CalendarPermissions.Columns.Add("Member Type")
            For Each row As DataRow In CalendarPermissions.Rows
                row("Member Type") = System.Enum.GetName(GetType(Constants.ExchangeGroupActionsAccountType), row("MemberType"))
            Next
            CalendarPermissions.Columns.Remove("MemberType")
            CalendarPermissions.Columns("Member").ColumnName = Resources.Content.UserOrGroup
            CalendarPermissions.Columns("Mailbox").ColumnName = Resources.Content.strMailbox
            CalendarPermissions.Columns("Permissions").ColumnName = Resources.Content.GN0000622
            CalendarPermissions.Columns("Member Type").ColumnName = Resources.Content.UserOrGroupType
            CalendarPermissions.Columns("MailboxType").ColumnName = Resources.Content.DGN1110617
            If Not OrganizationId = "0" Then
                CalendarPermissions.Columns.Remove("Company")
                CalendarPermissions.Columns.Remove("Customer")
                CalendarPermissions.Columns.Remove("Organization")
                CalendarPermissions.Columns.Remove("CustomerId")
                CalendarPermissions.Columns.Remove("CompanyId")
                CalendarPermissions.Columns.Remove("OwnerName")
            Else
                If Helper.IsLoggedInAsCustomer OrElse Helper.IsLoggedInAsReseller Then
                    CalendarPermissions.Columns.Remove("Company")
                    CalendarPermissions.Columns.Remove("CompanyId")
                    CalendarPermissions.Columns.Remove("OwnerName")
                    If Helper.IsLoggedInAsCustomer Then
                        CalendarPermissions.Columns.Remove("Customer")
                        CalendarPermissions.Columns.Remove("CustomerId")
                    End If
                End If
            End If
            rowsFound = True
            ReturnValue.Add("Calendar_Permissions", CalendarPermissions)
        Catch ex As Exception
            If ex.Message.ToLower().Contains("no record") Then
                ReturnValue.Add("Calendar_Permissions", CustomEmptyDataTable)
            Else
                Throw ex
            End If
        End Try

        ' When all four sections had no records, the caller gets an empty dictionary instead of
        ' four placeholder tables.
        If rowsFound = False Then
            ReturnValue.Clear()
            ReturnValue = New Dictionary(Of String, DataTable)
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds one forwarding sheet with a row per mailbox: "Name - UPN", type, forwarding flag,
    ''' forward target and deliver-and-forward flag, plus tenant columns. Customer logins only get
    ''' rows whose CustomerId matches. A "no record" failure returns the empty table with its
    ''' internal English column names, because renaming happens only after the read.
    ''' </summary>
    Public Shared Function GetDataToExportMailboxForwarding(ByVal ExchangeHostingId As String, _
                                                            Optional ByVal CompanyId As String = "0", _
                                                            Optional ByVal CustomerName As String = "", _
                                                            Optional ByVal OrganizationName As String = "", _
                                                            Optional ByVal DomainName As String = "", _
                                                            Optional ByVal UPN As String = "", _
                                                            Optional ByVal CustomerId As Integer = 0) As DataTable
        Dim ReturnValue As New DataTable
        ReturnValue.Columns.Add("Mailbox")
        ReturnValue.Columns.Add("MailboxType")
        ReturnValue.Columns.Add("ForwardingEnabled")
        ReturnValue.Columns.Add("ForwardTo")
        ReturnValue.Columns.Add("DeliverAndForward")
        ReturnValue.Columns.Add("Company")
        ReturnValue.Columns.Add("Customer")
        ReturnValue.Columns.Add("CompanyId")
        ReturnValue.Columns.Add("OwnerName")
        ReturnValue.Columns.Add("CustomerId")
        ReturnValue.Columns.Add("Organization")

        Try
            Dim dr As SqlClient.SqlDataReader
            dr = Exchange2007.Standalone.GetMailboxForwardingByExchHostingIdFromDB(ExchangeHostingId, CompanyId, CustomerName, OrganizationName, DomainName, UPN)
            While dr.Read
                ' For non-customer logins every row is taken, and CustomerId is not compared.
                If Not Helper.IsLoggedInAsCustomer OrElse dr("CustomerId").ToString.Equals(CustomerId.ToString) Then
                    Dim outrow As DataRow = ReturnValue.NewRow
                    outrow("Mailbox") = dr("MailBoxDisplayName") & " - " & dr("UPN")
                    outrow("MailboxType") = dr("MailboxType")
                    ' The flags are compared with "0": "0" becomes the No resource text, and any
                    ' other value becomes Yes.
                    outrow("ForwardingEnabled") = IIf(dr("ForwardingEnabled") = "0", Resources.Content.No, Resources.Content.Yes)
                    outrow("ForwardTo") = dr("ForwardTo")
                    outrow("DeliverAndForward") = IIf(dr("DeliverAndForward") = "0", Resources.Content.No, Resources.Content.Yes)
                    outrow("Company") = dr("Company")
                    outrow("Customer") = dr("Customer")
                    outrow("Organization") = dr("Organization")
                    outrow("CompanyId") = dr("CompanyId")
                    outrow("CustomerId") = dr("CustomerId")
                    outrow("OwnerName") = dr("OwnerName")
                    ReturnValue.Rows.Add(outrow)
                End If
            End While
            dr.Close()

            ' A hosting id other than "0" drops the tenant columns. With "0" they are renamed to
            ' localized headings, so the role-based removal below must use those localized names,
            ' because the original names no longer exist.
            If Not ExchangeHostingId = "0" Then
                ReturnValue.Columns.Remove("Company")
                ReturnValue.Columns.Remove("Customer")
                ReturnValue.Columns.Remove("Organization")
                ReturnValue.Columns.Remove("CompanyId")
                ReturnValue.Columns.Remove("OwnerName")
                ReturnValue.Columns.Remove("CustomerId")
            Else
                ReturnValue.Columns("Company").ColumnName = Resources.Content.GN00001134
                ReturnValue.Columns("Customer").ColumnName = Resources.Content.GN0000850
                ReturnValue.Columns("Organization").ColumnName = Resources.Content.DGN1110357
                ReturnValue.Columns("CompanyId").ColumnName = Resources.Content.USM0184
                ReturnValue.Columns("OwnerName").ColumnName = Resources.Content.OwnerName
                ReturnValue.Columns("CustomerId").ColumnName = Resources.Content.strCustomerId
            End If
            ReturnValue.Columns("Mailbox").ColumnName = Resources.Content.strMailbox
            ReturnValue.Columns("MailboxType").ColumnName = Resources.Content.DGN1110617
            ReturnValue.Columns("ForwardingEnabled").ColumnName = Resources.Content.ForwardingEnabled
            ReturnValue.Columns("ForwardTo").ColumnName = Resources.Content.DGN1110366
            ReturnValue.Columns("DeliverAndForward").ColumnName = Resources.Content.DeliverAndForward

            ' Reseller and customer logins lose the company column, and customer logins also lose
            ' the customer column; the id columns stay.
            If ExchangeHostingId = "0" AndAlso (Helper.IsLoggedInAsCustomer OrElse Helper.IsLoggedInAsReseller) Then
                ReturnValue.Columns.Remove(Resources.Content.GN00001134)
                If Helper.IsLoggedInAsCustomer Then
                    ReturnValue.Columns.Remove(Resources.Content.GN0000850)
                End If
            End If
        Catch ex As Exception
            If ex.Message.ToLower().Contains("no record") Then

            Else
                Throw ex
            End If
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Loads the hosted organization's mail contacts and reshapes them for export. Internal columns
    ''' are removed, the Disabled flag becomes Yes/No text, each row gets a country name looked up
    ''' by CountryId, and several columns are renamed to export headings. A "no record" failure
    ''' returns an empty table.
    ''' </summary>
    Public Shared Function GetDataToExportMailContacts(ByVal HostingId As String, ByVal ADDomainId As String, ByVal HostedOrgId As String, ByVal ContactName As String, ByVal PrimarySMTPEmail As String, ByVal TableName As String, ByVal SIPAddress As String, ByVal PhoneNumber As String, ByVal IsMailContact As String) As DataTable
        Dim ReturnValue As New DataTable
        Try
            Dim ds As New DataSet
            ReturnValue = Exchange2007.Standalone.GetMailContacts(ds, HostedOrgId, ContactName, PrimarySMTPEmail, "MailContacts", SIPAddress, PhoneNumber, "-1").Tables(0)

            ReturnValue.Columns.Remove("ADUserId")
            ReturnValue.Columns.Remove("PendingAction")
            ReturnValue.Columns.Remove("HostedOrgId")
            ReturnValue.Columns.Remove("IsMailContact")
            ReturnValue.Columns.Remove("IsSyncWithBackend")
            ReturnValue.Columns.Remove("SetExternalAsPrimary")

            ' The values are copied into new columns, the originals are removed, and the copies
            ' are renamed. This moves those columns to the end in this order and lets Disabled
            ' change from a boolean to text.
            ReturnValue.Columns.Add("Country", GetType(String))
            ReturnValue.Columns.Add("Name", GetType(String))
            ReturnValue.Columns.Add("MailContactDisplayName_TemporaryColumn", GetType(String))
            ReturnValue.Columns.Add("PrimarySMTPEmail_TemporaryColumn", GetType(String))
            ReturnValue.Columns.Add("ExternalEmailAddress_TemporaryColumn", GetType(String))
            ReturnValue.Columns.Add("ContactLDAPUrl_TemporaryColumn", GetType(String))
            ReturnValue.Columns.Add("PhoneNumber_TemporaryColumn", GetType(String))
            ReturnValue.Columns.Add("Disabled_TemporaryColumn", GetType(String))

            For Each Row As DataRow In ReturnValue.Rows
                Row("Disabled_TemporaryColumn") = IIf(Row("Disabled") = False, Resources.Content.No, Resources.Content.Yes)
                Row("MailContactDisplayName_TemporaryColumn") = Row("MailContactDisplayName")
                Row("ExternalEmailAddress_TemporaryColumn") = Row("ExternalEmailAddress")
                Row("ContactLDAPUrl_TemporaryColumn") = Row("ContactLDAPUrl")
                Row("PrimarySMTPEmail_TemporaryColumn") = Row("PrimarySMTPEmail")
                Row("PhoneNumber_TemporaryColumn") = Row("PhoneNumber")

                Dim ldap As String = Row("ContactLDAPUrl")
                If Not String.IsNullOrEmpty(ldap) Then
                    Row("Name") = ldap.Split(",")(0).Remove(0, 10)
                End If
                ' One country lookup runs per contact row, and Read is not checked. A CountryId
                ' with no country row therefore throws, and the error reaches the caller unless
                ' its message contains "no record".
                Dim CountryId As String = Row("CountryId")
                Using dr As SqlClient.SqlDataReader = SystemSettings.GetCountryById(CountryId)
                    dr.Read()
                    Row("Country") = dr("CountryName")
                    dr.Close()
                End Using

            Next
            ReturnValue.Columns.Remove("Disabled")
            ReturnValue.Columns.Remove("MailContactDisplayName")
            ReturnValue.Columns.Remove("ExternalEmailAddress")
            ReturnValue.Columns.Remove("ContactLDAPUrl")
            ReturnValue.Columns.Remove("PrimarySMTPEmail")
            ReturnValue.Columns.Remove("PhoneNumber")
            ReturnValue.Columns.Remove("MailContactID")
            ReturnValue.Columns.Remove("Name")
            ReturnValue.Columns.Remove("ContactLDAPUrl_TemporaryColumn")

            ReturnValue.Columns("MailContactDisplayName_TemporaryColumn").ColumnName = "DisplayName"
            ReturnValue.Columns("ExternalEmailAddress_TemporaryColumn").ColumnName = "ExternalEmail"
            ReturnValue.Columns("HideFromOtherALs").ColumnName = "HideFromAddressLists"
            ReturnValue.Columns("PrimarySMTPEmail_TemporaryColumn").ColumnName = "InternalEmail"
            ReturnValue.Columns("PhoneNumber_TemporaryColumn").ColumnName = "PhoneNumber"

            ReturnValue.Columns("Disabled_TemporaryColumn").ColumnName = "Disabled"

        Catch ex As Exception
            If ex.Message.ToLower().Contains("no record") Then

            Else
                Throw ex
            End If
        End Try
        Return ReturnValue
    End Function

    Public Shared Function GetDataToExportDistributionList(ByVal OrganizationId As Integer) As DataTable
        Dim ReturnValue As New DataTable
        Try
            ReturnValue = Exchange2007.Standalone.GetDistributionListForExport(OrganizationId)
            ReturnValue.Columns.Add("DisplayName")
            ReturnValue.Columns.Add("Type")
            ReturnValue.Columns.Add("PrimaryEmail")
            ReturnValue.Columns.Add("MemberEmails")
            ReturnValue.Columns.Add("ManagerEmails")
            ReturnValue.Columns.Add("EmailAliases")
            ReturnValue.Columns.Add("Requireallsendersareauthenticated")
            For Each Row As DataRow In ReturnValue.Rows
                Row("DisplayName") = Row("DistListName")
                ' The stored type is parsed to its DistributionListType name with
                ' "DistributionGroup" removed. That member's own name becomes empty text, while a
                ' name such as "SecurityGroup" stays as it is.
                Row("Type") = [Enum].Parse(GetType(Constants.DistributionListType), Row("DistributionListType")).ToString.Replace("DistributionGroup", "")
                Row("PrimaryEmail") = Row("PrimaryEmailAddress")
                Row("Requireallsendersareauthenticated") = Row("RequireSenderAuthentication")
                Row("ManagerEmails") = Row("ManagerUPN")
                If Not IsDBNull(Row("ManagerEmails")) Then
                    If Not String.IsNullOrEmpty(CType(Row("ManagerEmails"), String)) Then
                        Dim str As String = ""
                        For Each ManagerADId As String In Row("ManagerEmails").ToString.Split(",")
                            str += ManagerADId.Split("×")(1) & ","
                        Next
                        Row("ManagerEmails") = str.Trim(",").Replace(",", ";")
                    End If
                End If
                If Not String.IsNullOrEmpty(Row("EmailAddresses").ToString()) Then
                    Row("EmailAliases") = Row("EmailAddresses").ToString().Replace(",", ";")
                Else
                    Row("EmailAliases") = ""
                End If
                If (IsDBNull(Row("GroupMembers")) OrElse String.IsNullOrEmpty(Row("GroupMembers").ToString())) Then
                    Row("MemberEmails") = ""
                Else
                    If Not IsDBNull(Row("GroupMembers")) Then
                        Dim memberstr As String = ""
                        For Each memberstring As String In Row("GroupMembers").ToString.Split(",")
                            ' Member entries without "×" are skipped rather than throwing, unlike
                            ' manager entries.
                            If memberstring.Contains("×") Then
                                memberstr += memberstring.Split("×")(1) & ";"
                            End If
                        Next
                        Row("MemberEmails") = memberstr.Trim(";")
                    Else
                        Row("MemberEmails") = ""
                    End If
                End If
            Next
            ReturnValue.Columns.Remove("DistListName")
            ReturnValue.Columns.Remove("PrimaryEmailAddress")
            ReturnValue.Columns.Remove("GroupMembers")
            ReturnValue.Columns.Remove("ManagerUPN")
            ReturnValue.Columns.Remove("EmailAddresses")
            ReturnValue.Columns.Remove("DistributionListType")
            ReturnValue.Columns.Remove("RequireSenderAuthentication")
        Catch ex0 As Exception
            If ex0.Message.ToLower.Contains("no record") Then
                'do nothing
            Else
                Throw ex0
            End If
        End Try
        Return ReturnValue
    End Function

#End Region

    ''' <summary>
    ''' Returns " CustomerId = &lt;id&gt;, Organization = &lt;name&gt;" for audit messages. It uses
    ''' GetExHostingByOrgId and GetOrgNameByID for type "16", OCS.GetLyncHostingByOrgId for "18" and
    ''' ActiveDirectory.GetHostedOrg for "3". Any other type gives an empty string. Lookup errors
    ''' are swallowed, so the result may be empty or hold only the customer part.
    ''' </summary>
    Public Shared Function GetAuditLogOrgInfo(ByVal OrgId As String, ByVal TypeId As String) As String
        Dim AuditLogMessage As String = String.Empty
        If TypeId = "16" Then
            Try
                Dim dr As SqlClient.SqlDataReader
                dr = Exchange2007.Common.GetExHostingByOrgId(OrgId)
                dr.Read()
                AuditLogMessage += " CustomerId = " & dr("CustomerID")
                dr.Close()
                ' The organization name comes from a second lookup after the reader is closed, so
                ' if only that lookup fails, the customer part is still returned.
                AuditLogMessage += ", Organization = " & Exchange2007.Common.GetOrgNameByID(OrgId)
            Catch
            End Try
        ElseIf TypeId = "18" Then
            Try
                Dim dr As SqlClient.SqlDataReader
                dr = OCS.GetLyncHostingByOrgId(OrgId)
                dr.Read()
                AuditLogMessage += " CustomerId = " & dr("CustomerID")
                AuditLogMessage += ", Organization = " & dr("OrgName")
                dr.Close()
            Catch
            End Try
        ElseIf TypeId = "3" Then
            Try
                Dim dr As SqlClient.SqlDataReader
                dr = ActiveDirectory.GetHostedOrg(OrgId)
                dr.Read()
                AuditLogMessage += " CustomerId = " & dr("CustomerID")
                AuditLogMessage += ", Organization = " & dr("OrganizationName")
                dr.Close()
            Catch
            End Try
        End If
        Return AuditLogMessage
    End Function

End Class
