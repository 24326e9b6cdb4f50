Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' What the Exchange pages share: the mailbox quotas of an Exchange subscription (from its resources),
    ''' the addresses in use, the subscription of an organisation, and the Outlook profile files given to a
    ''' mailbox's user.
    ''' </summary>
    Public Class Common

#Region "Quotas"

        ''' <summary>
        ''' The mailbox resources of an Exchange subscription (HB_tblResources, package type 16) and the
        ''' mailbox types each counts: 285 user and linked mailboxes, 326 shared mailboxes, 282 the others
        ''' (room and equipment mailboxes).
        ''' </summary>
        Public Shared Function GetMailboxResourceCode(ByVal MailboxType As String) As String
            Select Case If(MailboxType, String.Empty).Trim().ToLowerInvariant()
                Case "user mailbox", "linked mailbox" : Return "285"
                Case "shared mailbox" : Return "326"
                Case Else : Return "282"
            End Select
        End Function

        Private Shared ReadOnly CountedTypes As String() = {"User Mailbox", "Linked Mailbox", "Shared Mailbox", "Room Mailbox", "Equipment Mailbox"}

        ''' <summary>
        ''' How many mailboxes a mailbox resource (282, 285, 326) counts in the organisations of an Exchange
        ''' subscription.
        ''' </summary>
        Public Shared Function GetMailboxResourceUsage(ByVal Cmd As SqlCommand, ByVal ExchHostingId As Integer, ByVal ResourceCode As String) As Integer
            Dim types As New List(Of String)
            For Each mailboxType As String In CountedTypes
                If GetMailboxResourceCode(mailboxType) = ResourceCode Then types.Add(mailboxType)
            Next
            Return HMC40.CountMailboxesOfHosting(Cmd, ExchHostingId, types)
        End Function

        ''' <summary>
        ''' True when one more mailbox of a resource (282, 285, 326) fits the Exchange subscription's quota.
        ''' False when the quota is used up, or the subscription is not an Exchange subscription of the
        ''' company's customers.
        ''' </summary>
        Public Shared Function AddMailboxAllowed(ByVal Cmd As SqlCommand, ByVal ExchHostingId As Object, ByVal CompanyId As Object, ByVal ResourceCode As String) As Boolean
            Dim hostingId As Integer = General.ToInt(ExchHostingId)
            Using hosting As SqlDataReader = HMC40.GetExchangeHostingOfCompany(Cmd, hostingId, General.ToInt(CompanyId))
                If Not hosting.Read() Then Return False
            End Using
            Dim quota As Integer = Subscriptions.GetResourceQuota(Cmd, hostingId, CInt(ResourceCode))
            If quota = -1 Then Return True
            Return GetMailboxResourceUsage(Cmd, hostingId, ResourceCode) < quota
        End Function

#End Region

#Region "Organisations and addresses"

        ''' <summary>
        ''' The Exchange subscription of an organisation: OrganizationId, ExchHostingId, CustomerID, CompanyId,
        ''' SubscriptionName. No row for an unknown organisation.
        ''' </summary>
        Public Shared Function GetExHostingByOrgId(ByVal OrganizationId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT o.OrganizationId, o.ExchHostingId, s.CustomerId AS CustomerID, c.CompanyId, s.SubscriptionName FROM HB_tblExchangeOrganizations o " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
                "WHERE o.OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)))
        End Function

        ''' <summary>
        ''' The name of an organisation, or an empty string.
        ''' </summary>
        Public Shared Function GetOrgNameByID(ByVal OrganizationId As Object) As String
            Return General.ToText(General.ExecuteScalar(Nothing, "SELECT OrganizationName FROM HB_tblExchangeOrganizations WHERE OrganizationId = @OrganizationId",
                General.Param("@OrganizationId", General.ToInt(OrganizationId))))
        End Function

        ''' <summary>
        ''' An empty string when an e-mail address is free, otherwise why it is not: the address is already
        ''' used by a recipient (of this organisation only, with OrganizationOnly; anywhere otherwise).
        ''' </summary>
        Public Shared Function CheckAliasInUse(ByVal OrganizationId As Object, ByVal EmailAddress As String, ByVal OrganizationOnly As Boolean, ByVal Cmd As SqlCommand) As String
            Using owner As SqlDataReader = HMC40.GetAddressOwner(Cmd, EmailAddress)
                If Not owner.Read() Then Return String.Empty
                If OrganizationOnly AndAlso CInt(owner("OrganizationId")) <> General.ToInt(OrganizationId) Then Return String.Empty
                Return "The address " & EmailAddress.Trim() & " is already being used by a " & owner("RecipientType").ToString() &
                    If(CInt(owner("OrganizationId")) = General.ToInt(OrganizationId), " of this organisation.", " of another organisation.")
            End Using
        End Function

        ''' <summary>
        ''' The languages a mailbox may be set to: the culture codes (e.g. en-us) of the panel's active
        ''' languages, by code.
        ''' </summary>
        Public Shared Function GetMailboxLanguages() As DataTable
            Return General.FillTable(Nothing, "MailboxLanguages", "SELECT Code, Name FROM HB_tblLanguages WHERE IsActive = 1 ORDER BY Code")
        End Function

        ''' <summary>
        ''' The time zones a mailbox may be set to: the Windows time-zone ids of the panel's time zones, by
        ''' UTC offset.
        ''' </summary>
        Public Shared Function GetMailboxTimeZones() As DataTable
            Return General.FillTable(Nothing, "MailboxTimeZones", "SELECT TimeZone, DisplayName FROM HB_tblTimeZones ORDER BY UTCOffsetMinutes, TimeZone")
        End Function

#End Region

#Region "Outlook profile"

        ''' <summary>
        ''' Writes the Outlook profile file (UserName.prf) of a mailbox's user into Folder: an Exchange account
        ''' on the mailbox server ServerFQDN (ServerAlias), reached over RPC-over-HTTP through RPCProxy when
        ''' given. ProviderId is the kind of Exchange deployment (1: on-premises servers).
        ''' </summary>
        Public Shared Sub OutlookProfileGenerator(ByVal UserName As String, ByVal ServerAlias As String, ByVal ServerFQDN As String, ByVal Folder As String,
                                                  ByVal ProviderId As String, ByVal RPCProxy As String)
            Dim text As New StringBuilder()
            text.AppendLine("; Outlook profile of " & UserName & " (mailbox server " & ServerAlias & ", provider " & ProviderId & ")")
            text.AppendLine("[General]")
            text.AppendLine("Custom=1")
            text.AppendLine("ProfileName=" & UserName)
            text.AppendLine("DefaultProfile=Yes")
            text.AppendLine("OverwriteProfile=Yes")
            text.AppendLine("ModifyDefaultProfileIfPresent=FALSE")
            text.AppendLine("[Service List]")
            text.AppendLine("ServiceX=Microsoft Outlook Client")
            text.AppendLine("ServiceEGS=Exchange Global Section")
            text.AppendLine("Service1=Microsoft Exchange Server")
            text.AppendLine("[ServiceEGS]")
            text.AppendLine("MailboxName=" & UserName)
            text.AppendLine("HomeServer=" & ServerFQDN)
            text.AppendLine("[Service1]")
            text.AppendLine("OverwriteExistingService=Yes")
            text.AppendLine("UniqueService=Yes")
            text.AppendLine("MailboxName=" & UserName)
            text.AppendLine("HomeServer=" & ServerFQDN)
            text.AppendLine("CachedExchangeMode=0x00000002")
            If Not String.IsNullOrEmpty(RPCProxy) Then
                text.AppendLine("RPCoverHTTP=TRUE")
                text.AppendLine("RPCProxyServer=" & RPCProxy)
                text.AppendLine("RPCProxyPrincipalName=msstd:" & RPCProxy)
                text.AppendLine("RPCProxyAuthScheme=Basic")
                text.AppendLine("RPCProxyOnlyOnSlowLinks=FALSE")
            End If
            File.WriteAllText(Path.Combine(Folder, UserName & ".prf"), text.ToString())
        End Sub

        ''' <summary>
        ''' Writes readme.txt into Folder: how the user of the profile sets Outlook up with it.
        ''' </summary>
        Public Shared Sub ReadMeGenerator(ByVal Folder As String, ByVal UserName As String)
            File.WriteAllText(Path.Combine(Folder, "readme.txt"),
                "Outlook set-up for " & UserName & Environment.NewLine & Environment.NewLine &
                "1. Close Outlook." & Environment.NewLine &
                "2. Double-click the .reg file of this folder and confirm: Outlook then reads " & UserName & ".prf the next time it starts." & Environment.NewLine &
                "3. Copy " & UserName & ".prf to C:\OutlookProfile\ and start Outlook." & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Writes Name.reg into Folder: the registry setting that makes the given Outlook version (2007, 2010,
        ''' 2013, 2016 and later) import the profile file from C:\OutlookProfile\.
        ''' </summary>
        Public Shared Sub RegisteryFileGenerator(ByVal Name As String, ByVal Folder As String, ByVal OutlookVersion As String)
            Dim office As String
            Select Case If(OutlookVersion, String.Empty).Trim()
                Case "2007", "12", "12.0" : office = "12.0"
                Case "2010", "14", "14.0" : office = "14.0"
                Case "2013", "15", "15.0" : office = "15.0"
                Case Else : office = "16.0"
            End Select
            Dim profile As String = Name.Split("_"c)(0)
            File.WriteAllText(Path.Combine(Folder, Name & ".reg"),
                "Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf &
                "[HKEY_CURRENT_USER\Software\Microsoft\Office\" & office & "\Outlook\Setup]" & vbCrLf &
                """ImportPRF""=""C:\\OutlookProfile\\" & profile & ".prf""" & vbCrLf &
                """FirstRun""=-" & vbCrLf & """First-Run""=-" & vbCrLf)
        End Sub

        ''' <summary>
        ''' Packs the files of Folder into Folder.zip (replacing an older one).
        ''' </summary>
        Public Shared Sub CreateZipFile(ByVal Folder As String)
            Dim zipPath As String = Folder.TrimEnd("\"c, "/"c) & ".zip"
            If File.Exists(zipPath) Then File.Delete(zipPath)
            Using stream As FileStream = File.Create(zipPath), archive As New ZipArchive(stream, ZipArchiveMode.Create)
                For Each filePath As String In Directory.GetFiles(Folder)
                    Dim entry As ZipArchiveEntry = archive.CreateEntry(Path.GetFileName(filePath))
                    Using target As Stream = entry.Open(), source As FileStream = File.OpenRead(filePath)
                        source.CopyTo(target)
                    End Using
                Next
            End Using
        End Sub

#End Region

    End Class

End Namespace
