Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports EventItem = RendaVik.TalriRel.Utility.Constants.EventItem

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' Mailbox archive, journaling, litigation hold and Unified Messaging. The UM mailbox policies
    ''' are the organisation's "ummailboxpolicy" objects on its servers (name, minPinLength).
    ''' </summary>
    Partial Public Class ExchangeManagement

#Region "Archive"

        ''' <summary>
        ''' The archive of a mailbox.
        ''' </summary>
        Public Shared Function GetMailboxArchiveSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As ArchiveSettings
            Dim mailbox As JObject = ReadMailbox(OrganizationId, CompanyId, MailboxUPN)
            Dim enabled As Boolean = Flag(mailbox, "archiveEnabled")
            Return New ArchiveSettings With {
                .ArchiveEnabled = enabled, .ArchiveName = If(enabled, RemoteServer.RemoteServerClient.TextOf(mailbox, "archiveName"), String.Empty),
                .ArchiveQuotaGB = If(enabled, Number(mailbox, "archiveQuota"), 0), .ArchiveWarningQuotaGB = If(enabled, Number(mailbox, "archiveWarningQuota"), 0)}
        End Function

        ''' <summary>
        ''' Gives a mailbox an archive (ASettings.ArchiveEnabled; its name defaults to "In-Place Archive - "
        ''' and the display name; the warning quota may not exceed the quota) or takes it away.
        ''' </summary>
        Public Shared Function SetMailboxArchiveSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                         ByVal ASettings As ArchiveSettings, ByVal AuditAccount As Object) As ResponseArguments
            ' Title labels the RunOnMailbox call and every Done message below, so the wrapper and
            ' the response carry the same operation name.
            Const Title As String = "Set mailbox archive settings"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' A null settings object counts as a request to disable. A caller that sends
                    ' nothing therefore takes the archive away instead of getting an argument
                    ' error.
                    If ASettings Is Nothing OrElse Not ASettings.ArchiveEnabled Then
                        ' Turning the archive off writes the flag and nulls the name and both
                        ' quotas in one change, so no old archive values stay on the mailbox
                        ' object.
                        ChangeMailbox(org, mailbox, New JObject(New JProperty("archiveEnabled", False), New JProperty("archiveName", JValue.CreateNull()),
                                                                New JProperty("archiveQuota", JValue.CreateNull()), New JProperty("archiveWarningQuota", JValue.CreateNull())))
                        Return Done(Title, "Archive of " & mailbox.UPN & " disabled.")
                    End If
                    ' Both quotas are checked before anything is written to the server.
                    If ASettings.ArchiveQuotaGB < 0 OrElse ASettings.ArchiveWarningQuotaGB < 0 Then Throw New ArgumentException("The archive quotas cannot be negative.")
                    ' A quota of 0 skips the comparison. For example, quota 50 with warning 60 is
                    ' refused, but quota 0 with warning 60 is accepted and written as is.
                    If ASettings.ArchiveQuotaGB > 0 AndAlso ASettings.ArchiveWarningQuotaGB > ASettings.ArchiveQuotaGB Then Throw New ArgumentException("The archive warning quota cannot exceed the archive quota.")
                    ' A blank name is built from the display name: a mailbox shown as "Sales" gets
                    ' "In-Place Archive - Sales". A given name is trimmed.
                    Dim name As String = If(String.IsNullOrWhiteSpace(ASettings.ArchiveName), "In-Place Archive - " & mailbox.DisplayName, ASettings.ArchiveName.Trim())
                    ChangeMailbox(org, mailbox, New JObject(New JProperty("archiveEnabled", True), New JProperty("archiveName", name),
                                                            New JProperty("archiveQuota", ASettings.ArchiveQuotaGB), New JProperty("archiveWarningQuota", ASettings.ArchiveWarningQuotaGB)))
                    ' The message reports the name that was actually written, so a defaulted name
                    ' shows up in it.
                    Return Done(Title, "Archive " & name & " of " & mailbox.UPN & " enabled.")
                End Function)
        End Function

#End Region

#Region "Journaling and litigation hold"

        ''' <summary>
        ''' The journaling of a mailbox.
        ''' </summary>
        Public Shared Function GetMailboxJournaling(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As JournalingSettings
            Dim mailbox As JObject = ReadMailbox(OrganizationId, CompanyId, MailboxUPN)
            ' When journaling is off, the address comes back empty and the scope as "Global",
            ' whatever the server object still holds.
            Dim enabled As Boolean = Flag(mailbox, "journalingEnabled")
            Return New JournalingSettings With {
                .JournalingEnabled = enabled, .JournalEmailAddress = If(enabled, RemoteServer.RemoteServerClient.TextOf(mailbox, "journalRecipient"), String.Empty),
                .Scope = If(enabled, RemoteServer.RemoteServerClient.TextOf(mailbox, "journalScope"), "Global")}
        End Function

        ''' <summary>
        ''' The only scopes accepted. Their spelling here, not the caller's, is what gets written,
        ''' and their order is how they are listed in the error.
        ''' </summary>
        Private Shared ReadOnly JournalScopes As String() = {"Global", "Internal", "External"}

        ''' <summary>
        ''' Journals a mailbox's mail (MJS.Scope: Global, Internal or External) to MJS.JournalEmailAddress (an
        ''' address outside the mailbox), or stops it.
        ''' </summary>
        Public Shared Function SetMailboxJournalingSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                            ByVal MJS As JournalingSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox journaling settings"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' As with the archive, a null settings object stops journaling instead of
                    ' failing. Stopping also nulls the recipient and scope.
                    If MJS Is Nothing OrElse Not MJS.JournalingEnabled Then
                        ChangeMailbox(org, mailbox, New JObject(New JProperty("journalingEnabled", False), New JProperty("journalRecipient", JValue.CreateNull()),
                                                                New JProperty("journalScope", JValue.CreateNull())))
                        Return Done(Title, "Journaling of " & mailbox.UPN & " stopped.")
                    End If
                    Dim recipient As String = RequireAddress(MJS.JournalEmailAddress, "The journal address")
                    ' The journal recipient is compared with both the mailbox's address and its
                    ' UPN, ignoring case, so either form of its own address is refused.
                    If String.Equals(recipient, mailbox.EmailAddress, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(recipient, mailbox.UPN, StringComparison.OrdinalIgnoreCase) Then
                        Throw New ArgumentException("A mailbox cannot be journaled to itself.")
                    End If
                    ' The scope is trimmed and matched ignoring case. " internal " becomes
                    ' "Internal", and a null scope becomes empty and so matches nothing.
                    Dim scope As String = Array.Find(JournalScopes, Function(s) String.Equals(s, If(MJS.Scope, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
                    ' Array.Find returns Nothing when no entry matches, which lands here.
                    If scope Is Nothing Then Throw New ArgumentException("""" & MJS.Scope & """ is not a journal scope: use " & String.Join(", ", JournalScopes) & ".")
                    ' The canonical scope from JournalScopes is written, not the raw input.
                    ChangeMailbox(org, mailbox, New JObject(New JProperty("journalingEnabled", True), New JProperty("journalRecipient", recipient), New JProperty("journalScope", scope)))
                    Return Done(Title, "Mail of " & mailbox.UPN & " (" & scope & ") is journaled to " & recipient & ".")
                End Function)
        End Function

        ''' <summary>
        ''' Puts a mailbox on litigation hold (Enable) or takes it off: on hold nothing is purged from it.
        ''' </summary>
        Public Shared Function UpdateMailboxLitigationHold(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                           ByVal Enable As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Update mailbox litigation hold"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' Enabling stamps the hold with the current UTC time in round-trip ("o") form,
                    ' and disabling nulls it. The CType to JToken lets both branches of If share
                    ' one type.
                    ChangeMailbox(org, mailbox, New JObject(New JProperty("litigationHoldEnabled", Enable),
                                                            New JProperty("litigationHoldDate", If(Enable, CType(New JValue(Date.UtcNow.ToString("o")), JToken), JValue.CreateNull()))))
                    Return Done(Title, "Litigation hold of " & mailbox.UPN & If(Enable, " enabled.", " disabled."))
                End Function)
        End Function

#End Region

#Region "Unified Messaging"

        ''' <summary>
        ''' The UM mailbox policies of the mailbox's organisation, by name.
        ''' </summary>
        Public Shared Function GetMailboxUMPolicies(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As String()
            Dim org As OrganizationContext = OpenOrganization(OrganizationId, CompanyId)
            ' The mailbox's result is not used: the policies depend only on the organisation.
            OpenMailbox(org, MailboxUPN)
            ' The policy names come back sorted; objects without a name still take part.
            Return (From p In UMPolicies(org) Let name = RemoteServer.RemoteServerClient.TextOf(p, "name") Order By name Select name).ToArray()
        End Function

        ''' <summary>
        ''' Lists every ummailboxpolicy object whose organization is this one, fresh from the server
        ''' on each call. The PIN check and UMFields both rely on it.
        ''' </summary>
        Private Shared Function UMPolicies(ByVal Org As OrganizationContext) As List(Of JObject)
            Return Agent(Org).ListObjects("ummailboxpolicy", New JObject(New JProperty("organization", Org.OrganizationName)))
        End Function

        ''' <summary>
        ''' The Unified Messaging settings of a mailbox.
        ''' </summary>
        Public Shared Function GetMailboxUMSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String) As UMSettings
            Dim mailbox As JObject = ReadMailbox(OrganizationId, CompanyId, MailboxUPN)
            Dim enabled As Boolean = Flag(mailbox, "umEnabled")
            ' Speech recognition is reported true only when UM is on, even if the flag is set on a
            ' mailbox with UM off.
            Return New UMSettings With {
                .UMEnabled = enabled, .UMMailboxPolicy = If(enabled, RemoteServer.RemoteServerClient.TextOf(mailbox, "umMailboxPolicy"), String.Empty),
                .Extension = If(enabled, RemoteServer.RemoteServerClient.TextOf(mailbox, "extension"), String.Empty),
                .AutomaticSpeechRecognitionEnabled = enabled AndAlso Flag(mailbox, "automaticSpeechRecognitionEnabled")}
        End Function

        ''' <summary>
        ''' Turns Unified Messaging on for a mailbox with a UM mailbox policy of the organisation and an
        ''' extension (3 to 8 digits) no other mailbox of the organisation has.
        ''' </summary>
        Public Shared Function EnableMailboxUMSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                       ByVal UMS As UMSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Enable mailbox UM"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Enable,
                Function(org, mailbox)
                    ' UMFields checks the policy, extension and ownership, and builds those three
                    ' fields. The flag is added here, because the update path must not switch UM
                    ' on.
                    Dim fields As JObject = UMFields(org, mailbox, UMS)
                    fields("umEnabled") = True
                    ' The fourth argument carries umEnabled as false or null.
                    ' SetMailboxUMSettings, DisableMailboxUMSettings and
                    ' SetMailboxUnifiedMessagingPIN pass True there instead.
                    Agent(org).ChangeObject("mailbox", mailbox.DN, fields, New JObject(New JProperty("umEnabled", New JArray(False, JValue.CreateNull()))))
                    ' fields("extension") is the trimmed, digit-checked extension UMFields
                    ' produced, not the caller's raw text.
                    Return Done(Title, "Unified Messaging enabled for " & mailbox.UPN & " on extension " & fields("extension").ToString() & ".")
                End Function)
        End Function

        ''' <summary>
        ''' Changes the UM mailbox policy, extension and speech recognition of a mailbox that has Unified
        ''' Messaging on.
        ''' </summary>
        Public Shared Function SetMailboxUMSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                    ByVal UMS As UMSettings, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox UM settings"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Update,
                Function(org, mailbox)
                    ' Unlike the enable path, umEnabled is left out of the fields, so this call
                    ' only changes policy, extension and speech recognition.
                    Agent(org).ChangeObject("mailbox", mailbox.DN, UMFields(org, mailbox, UMS), New JObject(New JProperty("umEnabled", True)))
                    Return Done(Title, "Unified Messaging settings of " & mailbox.UPN & " set successfully.")
                End Function)
        End Function

        ''' <summary>
        ''' Turns Unified Messaging off for a mailbox that has it on.
        ''' </summary>
        Public Shared Function DisableMailboxUMSettings(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Disable mailbox UM"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.Disable,
                Function(org, mailbox)
                    ' Disabling nulls the policy, extension, speech flag and stored PIN hash
                    ' together with the flag, so re-enabling needs a new PIN.
                    Agent(org).ChangeObject("mailbox", mailbox.DN, New JObject(
                        New JProperty("umEnabled", False), New JProperty("umMailboxPolicy", JValue.CreateNull()), New JProperty("extension", JValue.CreateNull()),
                        New JProperty("automaticSpeechRecognitionEnabled", JValue.CreateNull()), New JProperty("umPinHash", JValue.CreateNull())),
                        New JObject(New JProperty("umEnabled", True)))
                    Return Done(Title, "Unified Messaging disabled for " & mailbox.UPN & ".")
                End Function)
        End Function

        ''' <summary>
        ''' Sets the Unified Messaging PIN of a mailbox that has UM on: digits only, at least the policy's
        ''' minimum length (4 when it names none); with ResetPINOnLogon the user must change it at next call.
        ''' </summary>
        Public Shared Function SetMailboxUnifiedMessagingPIN(ByVal OrganizationId As Integer, ByVal CompanyId As Object, ByVal MailboxUPN As String,
                                                             ByVal NewPIN As Integer, ByVal ResetPINOnLogon As Boolean, ByVal AuditAccount As Object) As ResponseArguments
            Const Title As String = "Set mailbox UM PIN"
            Return RunOnMailbox(Title, OrganizationId, CompanyId, MailboxUPN, AuditAccount, EventItem.ResetPassword,
                Function(org, mailbox)
                    ' The live server object is read here for umEnabled and the policy name,
                    ' rather than any stored record.
                    Dim server As JObject = ServerMailbox(org, mailbox)
                    ' A mailbox without UM gets a Refused response with OperationNotAllowed,
                    ' returned rather than thrown, unlike the argument errors below.
                    If Not Flag(server, "umEnabled") Then Return Refused(Title, ResponseCodes.OperationNotAllowed, "Unified Messaging is not enabled for " & mailbox.UPN & ".")
                    Dim policyName As String = RemoteServer.RemoteServerClient.TextOf(server, "umMailboxPolicy")
                    Dim policy As JObject = UMPolicies(org).Find(Function(p) String.Equals(RemoteServer.RemoteServerClient.TextOf(p, "name"), policyName, StringComparison.OrdinalIgnoreCase))
                    ' Math.Max keeps the floor at 4. A policy minPinLength of 6 gives 6, and a
                    ' minPinLength of 2 gives 4.
                    Dim minimum As Integer = Math.Max(4, Number(policy, "minPinLength", 4))
                    ' The PIN arrives as an Integer, so leading zeros are lost. A PIN typed 0123
                    ' becomes "123", which has length 3 and is refused under a minimum of 4.
                    Dim pin As String = NewPIN.ToString(Globalization.CultureInfo.InvariantCulture)
                    ' A negative value is refused outright; otherwise its "-" sign would count as
                    ' a digit of the length.
                    If NewPIN < 0 OrElse pin.Length < minimum Then Throw New ArgumentException("The PIN must have at least " & minimum & " digits.")
                    ' Only the hash that SecretHash makes from the DN and the PIN text is written,
                    ' never the PIN itself. umPinExpired carries ResetPINOnLogon.
                    Agent(org).ChangeObject("mailbox", mailbox.DN, New JObject(New JProperty("umPinHash", SecretHash(mailbox.DN, pin)),
                                                                              New JProperty("umPinExpired", ResetPINOnLogon)), New JObject(New JProperty("umEnabled", True)))
                    Return Done(Title, "Unified Messaging PIN of " & mailbox.UPN & " set.")
                End Function)
        End Function

        ''' <summary>
        ''' The UM fields of a mailbox from UMS, checked: the policy is one of the organisation's, the
        ''' extension has 3 to 8 digits and belongs to no other mailbox of the organisation.
        ''' </summary>
        Private Shared Function UMFields(ByVal Org As OrganizationContext, ByVal Mailbox As MailboxRecord, ByVal UMS As UMSettings) As JObject
            ' Here a null settings object throws, unlike the archive and journaling setters, where
            ' null means off.
            If UMS Is Nothing Then Throw New ArgumentException("The UM settings are missing.")
            ' The policy name is trimmed and matched ignoring case against the organisation's
            ' current policies.
            Dim policy As JObject = UMPolicies(Org).Find(Function(p) String.Equals(RemoteServer.RemoteServerClient.TextOf(p, "name"), If(UMS.UMMailboxPolicy, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase))
            If policy Is Nothing Then Throw New ArgumentException("""" & UMS.UMMailboxPolicy & """ is not a UM mailbox policy of the organization.")
            Dim extension As String = If(UMS.Extension, String.Empty).Trim()
            ' The extension must be 3 to 8 ASCII digits after trimming. "1234" passes, while "12",
            ' "12a4" and "123456789" fail.
            If Not Regex.IsMatch(extension, "^[0-9]{3,8}$") Then Throw New ArgumentException("The extension must have 3 to 8 digits.")
            ' The server is asked for the organisation's mailboxes that already carry this
            ' extension.
            Dim holders As List(Of JObject) = Agent(Org).ListObjects("mailbox", New JObject(New JProperty("organization", Org.OrganizationName), New JProperty("extension", extension)))
            ' The mailbox itself may be among the holders, so saving its own extension again
            ' passes. Any other holder, matched by DN ignoring case, refuses it.
            If holders.Exists(Function(h) Not String.Equals(RemoteServer.RemoteServerClient.TextOf(h, "id"), Mailbox.DN, StringComparison.OrdinalIgnoreCase)) Then
                Throw New ArgumentException("The extension " & extension & " belongs to another mailbox.")
            End If
            ' The policy's name is written as the server spells it, not in the caller's casing.
            Return New JObject(New JProperty("umMailboxPolicy", RemoteServer.RemoteServerClient.TextOf(policy, "name")), New JProperty("extension", extension),
                               New JProperty("automaticSpeechRecognitionEnabled", UMS.AutomaticSpeechRecognitionEnabled))
        End Function

#End Region

    End Class

End Namespace
