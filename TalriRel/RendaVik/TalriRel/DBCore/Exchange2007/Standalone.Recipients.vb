Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    ''' <summary>
    ''' The recipients of an organisation as the Exchange pages list and export them: the picker entities
    ''' (ADObjectEntity), mail users, contacts, groups and mailbox forwarding.
    ''' </summary>
    Partial Public Class Standalone

#Region "Recipients"

        ''' <summary>
        ''' A mailbox (see HMC40.GetMBDetail). No row for an unknown id.
        ''' </summary>
        Public Shared Function GetMBDetail(ByVal MailboxId As Object) As SqlDataReader
            Return HMC40.GetMBDetail(MailboxId)
        End Function

        ''' <summary>
        ''' A distribution group (see HMC40.GetDistributionList). No row for an unknown id.
        ''' </summary>
        Public Shared Function GetDistributionList(ByVal DistListId As Object) As SqlDataReader
            Return HMC40.GetDistributionList(DistListId)
        End Function

        ''' <summary>
        ''' A mail user of an organisation: MailUserId, DisplayName, ExternalEmailAddress, UserLDAPURL. No row
        ''' when the organisation has no such mail user.
        ''' </summary>
        Public Shared Function GetMailUser(ByVal OrganizationId As Object, ByVal MailUserId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT MailContactID AS MailUserId, MailContactDisplayName AS DisplayName, ExternalEmailAddress, ContactLDAPUrl AS UserLDAPURL " &
                "FROM HB_tblExchangeMailContacts WHERE OrganizationId = @OrganizationId AND MailContactID = @MailUserId AND IsMailContact = 0",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)), General.Param("@MailUserId", General.ToInt(MailUserId)))
        End Function

        ''' <summary>
        ''' The alternate e-mail address of the directory user of a mailbox, or an empty string.
        ''' </summary>
        Public Shared Function GetAlternateEmailofADUserByMBID(ByVal MailboxId As Object) As String
            Return General.ToText(General.ExecuteScalar(Nothing,
                "SELECT u.AlternateEmail FROM HB_tblExchangeMailboxes m INNER JOIN HB_tblADUsers u ON u.ADUserId = m.ADUserId WHERE m.MailboxId = @MailboxId",
                General.Param("@MailboxId", General.ToInt(MailboxId))))
        End Function

        ''' <summary>
        ''' The mailboxes of an organisation other than room and equipment mailboxes: MailboxID,
        ''' MailboxDisplayName, EmailAddress, MailboxType, by name.
        ''' </summary>
        Public Shared Function GetNonResourceMailboxesByOrganizationID(ByVal OrganizationId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT MailboxId AS MailboxID, MailboxDisplayName, EmailAddress, MailboxType FROM HB_tblExchangeMailboxes " &
                "WHERE OrganizationId = @OrganizationId AND MailboxType NOT IN (N'Room Mailbox', N'Equipment Mailbox') ORDER BY MailboxDisplayName, MailboxId",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)))
        End Function

#End Region

#Region "Picker entities"

        ''' <summary>
        ''' The mailboxes and groups of an organisation as picker entities.
        ''' </summary>
        Public Shared Function GetExchangeMailboxesAndDLs(ByVal OrganizationId As Object) As List(Of ADObjectEntity)
            Dim result As List(Of ADObjectEntity) = MailboxEntities(OrganizationId, False)
            result.AddRange(GroupEntities(OrganizationId, False))
            Return result
        End Function

        ''' <summary>
        ''' The mailboxes, groups, contacts and mail users of an organisation as picker entities (contacts and
        ''' mail users also from the organisation's hosted organisation HostedOrgId).
        ''' </summary>
        Public Shared Function GetExchangeEntitiesWithMailUsers(ByVal OrganizationId As Object, ByVal HostedOrgId As Object) As List(Of ADObjectEntity)
            Dim result As List(Of ADObjectEntity) = GetExchangeMailboxesAndDLs(OrganizationId)
            Dim contacts As DataTable = General.FillTable(Nothing, "Contacts",
                "SELECT MailContactID, MailContactDisplayName, ExternalEmailAddress, IsMailContact FROM HB_tblExchangeMailContacts " &
                "WHERE OrganizationId = @OrganizationId OR (@HostedOrgId > 0 AND HostedOrgId = @HostedOrgId) ORDER BY MailContactDisplayName, MailContactID",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)), General.Param("@HostedOrgId", General.ToInt(HostedOrgId)))
            For Each row As DataRow In contacts.Rows
                Dim isContact As Boolean = CBool(row("IsMailContact"))
                result.Add(New ADObjectEntity With {
                    .EntityDBId = row("MailContactID").ToString(),
                    .EntityType = If(isContact, "contact", "mailuser"),
                    .EntityEmail = row("ExternalEmailAddress").ToString(),
                    .EntityText = row("MailContactDisplayName").ToString() & " - " & row("ExternalEmailAddress").ToString() & If(isContact, " (Contact)", " (Mail User)")})
            Next
            Return result
        End Function

        ''' <summary>
        ''' The room mailboxes and room lists of an organisation as picker entities.
        ''' </summary>
        Public Shared Function GetExchangeEntitiesRoomMailboxesOnly(ByVal OrganizationId As Object) As List(Of ADObjectEntity)
            Dim result As List(Of ADObjectEntity) = MailboxEntities(OrganizationId, True)
            result.AddRange(GroupEntities(OrganizationId, True))
            Return result
        End Function

        Private Shared Function MailboxEntities(ByVal OrganizationId As Object, ByVal RoomsOnly As Boolean) As List(Of ADObjectEntity)
            Dim result As New List(Of ADObjectEntity)
            Dim table As DataTable = General.FillTable(Nothing, "Mailboxes",
                "SELECT MailboxId, MailboxDisplayName, EmailAddress, MailboxType FROM HB_tblExchangeMailboxes " &
                "WHERE OrganizationId = @OrganizationId AND (@RoomsOnly = 0 OR MailboxType = N'Room Mailbox') ORDER BY MailboxDisplayName, MailboxId",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)), General.Param("@RoomsOnly", If(RoomsOnly, 1, 0)))
            For Each row As DataRow In table.Rows
                result.Add(New ADObjectEntity With {
                    .EntityDBId = row("MailboxId").ToString(), .EntityType = "mailbox",
                    .EntityTypeDetail = row("MailboxType").ToString(), .EntityEmail = row("EmailAddress").ToString(),
                    .EntityText = row("MailboxDisplayName").ToString() & " - " & row("EmailAddress").ToString() & " (Mailbox)"})
            Next
            Return result
        End Function

        Private Shared Function GroupEntities(ByVal OrganizationId As Object, ByVal RoomsOnly As Boolean) As List(Of ADObjectEntity)
            Dim result As New List(Of ADObjectEntity)
            Dim table As DataTable = General.FillTable(Nothing, "Groups",
                "SELECT DistListId, DistListName, EmailAddress, DistributionListType FROM HB_tblExchangeDistributionLists " &
                "WHERE OrganizationId = @OrganizationId AND (@RoomsOnly = 0 OR DistributionListType = @Room) ORDER BY DistListName, DistListId",
                General.Param("@OrganizationId", General.ToInt(OrganizationId)), General.Param("@RoomsOnly", If(RoomsOnly, 1, 0)),
                General.Param("@Room", CInt(Utility.Constants.DistributionListType.Room)))
            For Each row As DataRow In table.Rows
                result.Add(New ADObjectEntity With {
                    .EntityDBId = row("DistListId").ToString(), .EntityType = "distlist",
                    .EntityTypeDetail = row("DistributionListType").ToString(), .EntityEmail = row("EmailAddress").ToString(),
                    .EntityText = row("DistListName").ToString() & " - " & row("EmailAddress").ToString() & " (Group)"})
            Next
            Return result
        End Function

#End Region

#Region "Lists and exports"

        ''' <summary>
        ''' Fills the named table of the DataSet with the contacts and mail users of a hosted organisation
        ''' (every HB_tblExchangeMailContacts column). ContactName, PrimarySMTPEmail, SIPAddress and
        ''' PhoneNumber match part of the value and are left out when blank; IsMailContact "1" keeps contacts,
        ''' "0" mail users, "-1" both. Returns the DataSet.
        ''' </summary>
        Public Shared Function GetMailContacts(ByVal Ds As DataSet, ByVal HostedOrgId As String, ByVal ContactName As String, ByVal PrimarySMTPEmail As String,
                                               ByVal TableName As String, ByVal SIPAddress As String, ByVal PhoneNumber As String, ByVal IsMailContact As String) As DataSet
            General.FillDataSet(Ds, TableName, Nothing,
                "SELECT MailContactID, OrganizationId, HostedOrgId, ADUserId, MailContactDisplayName, ExternalEmailAddress, PrimarySMTPEmail, ContactLDAPUrl, " &
                "CountryId, PhoneNumber, SIPAddress, Disabled, HideFromOtherALs, PendingAction, IsMailContact, IsSyncWithBackend, SetExternalAsPrimary " &
                "FROM HB_tblExchangeMailContacts WHERE HostedOrgId = @HostedOrgId AND MailContactDisplayName LIKE N'%' + @ContactName + N'%' " &
                "AND PrimarySMTPEmail LIKE N'%' + @PrimarySMTPEmail + N'%' AND SIPAddress LIKE N'%' + @SIPAddress + N'%' " &
                "AND PhoneNumber LIKE N'%' + @PhoneNumber + N'%' AND (@IsMailContact < 0 OR IsMailContact = @IsMailContact) " &
                "ORDER BY MailContactDisplayName, MailContactID",
                General.Param("@HostedOrgId", General.ToInt(HostedOrgId)),
                General.Param("@ContactName", If(ContactName, String.Empty).Trim()),
                General.Param("@PrimarySMTPEmail", If(PrimarySMTPEmail, String.Empty).Trim()),
                General.Param("@SIPAddress", If(SIPAddress, String.Empty).Trim()),
                General.Param("@PhoneNumber", If(PhoneNumber, String.Empty).Trim()),
                General.Param("@IsMailContact", General.ToInt(IsMailContact, -1)))
            Return Ds
        End Function

        ''' <summary>
        ''' The groups of an organisation for the export: DistListName, PrimaryEmailAddress,
        ''' DistributionListType, RequireSenderAuthentication, ManagerUPN ("address×address" of the manager, if any),
        ''' GroupMembers ("address×address" of each member, comma-separated) and EmailAddresses (the other addresses,
        ''' comma-separated).
        ''' </summary>
        Public Shared Function GetDistributionListForExport(ByVal OrganizationId As Integer) As DataTable
            Dim table As DataTable = General.FillTable(Nothing, "DistributionLists",
                "SELECT DistListId, DistListName, EmailAddress AS PrimaryEmailAddress, DistributionListType, RequireSenderAuthentication, ManagerUPN " &
                "FROM HB_tblExchangeDistributionLists WHERE OrganizationId = @OrganizationId ORDER BY DistListName, DistListId",
                General.Param("@OrganizationId", OrganizationId))
            table.Columns.Add("GroupMembers", GetType(String))
            table.Columns.Add("EmailAddresses", GetType(String))
            For Each row As DataRow In table.Rows
                Dim groupId As Integer = CInt(row("DistListId"))
                If row("ManagerUPN").ToString().Length > 0 Then row("ManagerUPN") = row("ManagerUPN").ToString() & "×" & row("ManagerUPN").ToString()
                Dim members As New List(Of String)
                For Each member As DataRow In HMC40.GetDistributionListMembers(Nothing, groupId).Rows
                    members.Add(member("MemberEmail").ToString() & "×" & member("MemberEmail").ToString())
                Next
                row("GroupMembers") = String.Join(",", members)
                row("EmailAddresses") = String.Join(",", HMC40.GetRecipientAddresses(Nothing, "group", groupId))
            Next
            table.Columns.Remove("DistListId")
            Return table
        End Function

        ''' <summary>
        ''' The forwarding of the mailboxes of an Exchange subscription (ExchHostingId "0": of every
        ''' subscription of the company's customers): MailBoxDisplayName, UPN, MailboxType, ForwardingEnabled,
        ''' ForwardTo and DeliverAndForward (0 or 1), Company, Customer, Organization, CompanyId, OwnerName and
        ''' CustomerId. The text filters match part of the customer's name, the organisation's name, the
        ''' primary address's domain and the UPN.
        ''' </summary>
        Public Shared Function GetMailboxForwardingByExchHostingIdFromDB(ByVal ExchHostingId As String, ByVal CompanyId As String, ByVal CustomerName As String,
                                                                        ByVal OrganizationName As String, ByVal DomainName As String, ByVal UPN As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT m.MailboxDisplayName AS MailBoxDisplayName, m.UPN, m.MailboxType, CAST(m.ForwardingEnabled AS INT) AS ForwardingEnabled, m.ForwardTo, " &
                "CAST(m.DeliverAndForward AS INT) AS DeliverAndForward, co.CompanyName AS Company, c.FirstName + N' ' + c.LastName AS Customer, " &
                "o.OrganizationName AS Organization, c.CompanyId, co.FirstName + N' ' + co.LastName AS OwnerName, c.CustomerId " &
                "FROM HB_tblExchangeMailboxes m " &
                "INNER JOIN HB_tblExchangeOrganizations o ON o.OrganizationId = m.OrganizationId " &
                "INNER JOIN HB_tblSubscriptions s ON s.Id = o.ExchHostingId " &
                "INNER JOIN HB_tblCustomers c ON c.CustomerId = s.CustomerId " &
                "INNER JOIN HB_tblCompanies co ON co.CompanyId = c.CompanyId " &
                "WHERE (@ExchHostingId = 0 OR o.ExchHostingId = @ExchHostingId) AND (@CompanyId = 0 OR c.CompanyId = @CompanyId) " &
                "AND (c.FirstName + N' ' + c.LastName) LIKE N'%' + @CustomerName + N'%' AND o.OrganizationName LIKE N'%' + @OrganizationName + N'%' " &
                "AND m.EmailAddress LIKE N'%' + @DomainName + N'%' AND m.UPN LIKE N'%' + @UPN + N'%' " &
                "ORDER BY o.OrganizationName, m.MailboxDisplayName",
                General.Param("@ExchHostingId", General.ToInt(ExchHostingId)), General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerName", If(CustomerName, String.Empty).Trim()),
                General.Param("@OrganizationName", If(OrganizationName, String.Empty).Trim()),
                General.Param("@DomainName", If(DomainName, String.Empty).Trim()),
                General.Param("@UPN", If(UPN, String.Empty).Trim()))
        End Function

#End Region

    End Class

End Namespace
