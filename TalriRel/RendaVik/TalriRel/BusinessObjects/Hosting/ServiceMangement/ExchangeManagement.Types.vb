Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' What the Exchange web methods send and return: plain public properties and parameterless
    ''' constructors, so the XML and JSON serialisers of the web services can write and read them.
    ''' </summary>
    Partial Public Class ExchangeManagement

        ''' <summary>
        ''' An Exchange organisation of an Exchange subscription (HostingId).
        ''' </summary>
        <Serializable()>
        Public Class ExchangeOrganization
            Public Property OrganizationId As Integer
            ''' <summary>The name the Exchange servers know the organisation by (unique).</summary>
            Public Property OrganizationName As String = String.Empty
            Public Property HostingId As Integer
            ''' <summary>The hosted Active Directory organisation its users live in.</summary>
            Public Property HostedOrgId As Integer
            ''' <summary>The first accepted domain, made when the organisation is added, and its default one.</summary>
            Public Property DefaultDomain As String = String.Empty
            Public Property CreatedDate As Date
        End Class

        ''' <summary>
        ''' An accepted domain of an organisation. DomainType: Authoritative, InternalRelay or ExternalRelay.
        ''' </summary>
        <Serializable()>
        Public Class ExchangeDomain
            Public Property OrganizationId As Integer
            Public Property DomainName As String = String.Empty
            Public Property DomainType As String = "Authoritative"
            Public Property IsDefault As Boolean
            Public Property RequireTLS As Boolean
        End Class

        ''' <summary>
        ''' A mailbox. To add one: DisplayName, UserPrincipalName (or Alias, then on the organisation's default
        ''' domain), MailboxType (User Mailbox when empty), Password for a user the directory does not have
        ''' yet, and optionally PrimaryEmailAddress and Database.
        ''' </summary>
        <Serializable()>
        Public Class ExchangeMailbox
            Public Property MailboxId As Integer
            Public Property DisplayName As String = String.Empty
            Public Property FirstName As String = String.Empty
            Public Property LastName As String = String.Empty
            Public Property UserPrincipalName As String = String.Empty
            Public Property [Alias] As String = String.Empty
            Public Property PrimaryEmailAddress As String = String.Empty
            Public Property MailboxType As String = String.Empty
            Public Property Password As String = String.Empty
            Public Property Database As String = String.Empty
            Public Property Disabled As Boolean
        End Class

        ''' <summary>
        ''' The general settings of a mailbox: its user's names and contact details, its alias and whether the
        ''' address lists show it.
        ''' </summary>
        <Serializable()>
        Public Class MailboxGeneralSettings
            Public Property DisplayName As String = String.Empty
            Public Property FirstName As String = String.Empty
            Public Property Initials As String = String.Empty
            Public Property LastName As String = String.Empty
            Public Property [Alias] As String = String.Empty
            Public Property HiddenFromAddressLists As Boolean
            Public Property Company As String = String.Empty
            Public Property Department As String = String.Empty
            Public Property JobTitle As String = String.Empty
            Public Property BusinessPhone As String = String.Empty
            Public Property MobilePhone As String = String.Empty
            Public Property Fax As String = String.Empty
            Public Property Address As String = String.Empty
            Public Property City As String = String.Empty
            Public Property State As String = String.Empty
            Public Property ZipCode As String = String.Empty
            Public Property Country As String = String.Empty
            Public Property Notes As String = String.Empty
        End Class

        ''' <summary>
        ''' An e-mail address of a mailbox.
        ''' </summary>
        <Serializable()>
        Public Class MailboxEmailAddress
            Public Property EmailAddress As String = String.Empty
            Public Property IsPrimary As Boolean
        End Class

        ''' <summary>
        ''' Where a mailbox's mail is forwarded to (a recipient of the organisation), and whether it is also
        ''' delivered to the mailbox.
        ''' </summary>
        <Serializable()>
        Public Class Forwarding
            Public Property ForwardingEnabled As Boolean
            Public Property ForwardTo As String = String.Empty
            Public Property DeliverToMailboxAndForward As Boolean
        End Class

        ''' <summary>
        ''' A recipient the delivery restrictions of a mailbox may name. RecipientType: mailbox, group or contact.
        ''' </summary>
        <Serializable()>
        Public Class MailflowAddress
            Public Property DisplayName As String = String.Empty
            Public Property EmailAddress As String = String.Empty
            Public Property RecipientType As String = String.Empty
        End Class

        ''' <summary>
        ''' The delivery restrictions of a mailbox: whose mail it accepts (everyone's when empty), whose it
        ''' rejects, whether senders must be authenticated, and the message size and recipient limits (0: none).
        ''' </summary>
        <Serializable()>
        Public Class MailflowSettings
            Public Property AcceptMessagesOnlyFrom As String() = New String() {}
            Public Property RejectMessagesFrom As String() = New String() {}
            Public Property RequireSenderAuthentication As Boolean
            Public Property MaxSendSizeKB As Integer
            Public Property MaxReceiveSizeKB As Integer
            Public Property RecipientLimits As Integer
        End Class

        ''' <summary>
        ''' The storage quotas (MB, 0: the database's defaults), deleted-item retention and the client
        ''' protocols of a mailbox.
        ''' </summary>
        <Serializable()>
        Public Class MailboxAdvancedSettings
            Public Property IssueWarningQuotaMB As Integer
            Public Property ProhibitSendQuotaMB As Integer
            Public Property ProhibitSendReceiveQuotaMB As Integer
            Public Property RetainDeletedItemsForDays As Integer = 14
            Public Property OWAEnabled As Boolean = True
            Public Property ActiveSyncEnabled As Boolean = True
            Public Property MAPIEnabled As Boolean = True
            Public Property POPEnabled As Boolean
            Public Property IMAPEnabled As Boolean
        End Class

        ''' <summary>
        ''' The archive of a mailbox: whether it has one, its name and quotas (GB).
        ''' </summary>
        <Serializable()>
        Public Class ArchiveSettings
            Public Property ArchiveEnabled As Boolean
            Public Property ArchiveName As String = String.Empty
            Public Property ArchiveQuotaGB As Integer
            Public Property ArchiveWarningQuotaGB As Integer
        End Class

        ''' <summary>
        ''' The journaling of a mailbox: whether its mail is journaled, to which address, and which mail
        ''' (Global, Internal or External).
        ''' </summary>
        <Serializable()>
        Public Class JournalingSettings
            Public Property JournalingEnabled As Boolean
            Public Property JournalEmailAddress As String = String.Empty
            Public Property Scope As String = "Global"
        End Class

        ''' <summary>
        ''' The Unified Messaging settings of a mailbox: whether UM is on, its UM mailbox policy and extension,
        ''' and whether callers may use speech recognition.
        ''' </summary>
        <Serializable()>
        Public Class UMSettings
            Public Property UMEnabled As Boolean
            Public Property UMMailboxPolicy As String = String.Empty
            Public Property Extension As String = String.Empty
            Public Property AutomaticSpeechRecognitionEnabled As Boolean
        End Class

        ''' <summary>
        ''' A mail contact (or mail user): the external address mail goes to, its address inside the
        ''' organisation (on an accepted domain; optional), its names, and its optional information.
        ''' </summary>
        <Serializable()>
        Public Class MailContact
            Public Property DisplayName As String = String.Empty
            Public Property FirstName As String = String.Empty
            Public Property LastName As String = String.Empty
            Public Property ExternalEmailAddress As String = String.Empty
            Public Property PrimaryEmailAddress As String = String.Empty
            Public Property HiddenFromAddressLists As Boolean
            Public Property Disabled As Boolean
            Public Property CountryId As Integer
            Public Property PhoneNumber As String = String.Empty
            Public Property OptionalInformation As ContactInformation
        End Class

        ''' <summary>
        ''' The optional information of a mail contact.
        ''' </summary>
        <Serializable()>
        Public Class ContactInformation
            Public Property Company As String = String.Empty
            Public Property Department As String = String.Empty
            Public Property JobTitle As String = String.Empty
            Public Property Address As String = String.Empty
            Public Property City As String = String.Empty
            Public Property State As String = String.Empty
            Public Property ZipCode As String = String.Empty
            Public Property Country As String = String.Empty
            Public Property BusinessPhone As String = String.Empty
            Public Property MobilePhone As String = String.Empty
            Public Property Fax As String = String.Empty
        End Class

        ''' <summary>
        ''' The delivery restrictions of a mail contact.
        ''' </summary>
        <Serializable()>
        Public Class MailContactMailflowSettings
            Public Property AcceptMessagesOnlyFrom As String() = New String() {}
            Public Property RejectMessagesFrom As String() = New String() {}
            Public Property RequireSenderAuthentication As Boolean
            Public Property MaxReceiveSizeKB As Integer
        End Class

        ''' <summary>
        ''' A distribution group: its name, primary address, type, manager (a mailbox's UPN or address) and
        ''' first members (addresses).
        ''' </summary>
        <Serializable()>
        Public Class DistributionList
            Public Property DisplayName As String = String.Empty
            Public Property EmailAddress As String = String.Empty
            Public Property DistributionListType As Utility.Constants.DistributionListType = Utility.Constants.DistributionListType.DistributionGroup
            Public Property ManagedBy As String = String.Empty
            Public Property RequireSenderAuthentication As Boolean = True
            Public Property Members As String() = New String() {}
        End Class

        ''' <summary>
        ''' An e-mail address of a distribution group.
        ''' </summary>
        <Serializable()>
        Public Class GroupEmailAddress
            Public Property EmailAddress As String = String.Empty
            Public Property IsPrimary As Boolean
        End Class

        ''' <summary>
        ''' The advanced settings of a group: its name, notes, manager, whether the address lists show it,
        ''' whether senders must be authenticated and the largest message it accepts (KB, 0: no limit).
        ''' </summary>
        <Serializable()>
        Public Class GroupAdvancedSettings
            Public Property DisplayName As String = String.Empty
            Public Property Notes As String = String.Empty
            Public Property ManagedBy As String = String.Empty
            Public Property HiddenFromAddressLists As Boolean
            Public Property RequireSenderAuthentication As Boolean = True
            Public Property MaxReceiveSizeKB As Integer
        End Class

        ''' <summary>
        ''' The moderation of a group: whether mail to it needs approval, by whom, whose mail bypasses it and
        ''' whom the senders of rejected mail are told (Always, Internal or Never).
        ''' </summary>
        <Serializable()>
        Public Class MessageApprovalSettings
            Public Property ModerationEnabled As Boolean
            Public Property ModeratedBy As String() = New String() {}
            Public Property BypassModerationFrom As String() = New String() {}
            Public Property SendModerationNotifications As String = "Always"
        End Class

    End Class

End Namespace
