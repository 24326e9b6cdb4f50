Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore.Exchange2007

    Partial Public Class Standalone

#Region "Mailbox signatures"

        ''' <summary>
        ''' The characters that separate the recipients' domains an Exchange transport agent sends (a list
        ''' or a JSON array of names).
        ''' </summary>
        Private Shared ReadOnly DomainSeparators As Char() = {","c, ";"c, " "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab, "["c, "]"c, """"c}

        ''' <summary>
        ''' The signature-agent records of the Exchange server whose calls come from ClientIP
        ''' (HB_tblExchangeSignatureServers of an active server group), oldest first: ServerGroupId,
        ''' SecureKey, ServiceLogin and ServicePassword (encrypted, Utility.Encrypt) and the service account
        ''' and NetBIOS name of the group's AD domain: ADLogin, ADPassword (encrypted) and DomainNetBIOSName
        ''' ("" when the group has no domain). No row for an address no server has.
        ''' </summary>
        Public Shared Function GetSignatureSettings(ByVal ClientIP As String) As DataTable
            Return General.FillTable(Nothing, "SignatureSettings",
                "SELECT s.ServerGroupId, s.SecureKey, s.ServiceLogin, s.ServicePassword, " &
                "ISNULL(d.ADLogin, N'') AS ADLogin, ISNULL(d.ADPassword, N'') AS ADPassword, ISNULL(d.DomainNETBIOS, N'') AS DomainNetBIOSName " &
                "FROM HB_tblExchangeSignatureServers s " &
                "INNER JOIN HB_tblExchangeServerGroups g ON g.ServerGroupId = s.ServerGroupId " &
                "LEFT JOIN HB_tblADDomains d ON d.ADDomainId = g.ADDomainId " &
                "WHERE s.ServerIP = @ServerIP AND g.IsActive = 1 ORDER BY s.SignatureServerId",
                General.Param("@ServerIP", If(ClientIP, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' The signature of a sender's outgoing mail in a server group: the HTML signature when BodyFormat
        ''' is "HTML", else the text one, with %%DisplayName%% (the sender's hosted AD user, else the
        ''' address) and %%Email%% filled in (HTML-encoded in the HTML signature); %%ServerIP%% is left for
        ''' the caller. "" when the sender has no active signature in the group, or when the signature is
        ''' for external mail only and every one of Domains (the recipients' domains) is the sender's own.
        ''' IsSignatureExist tells whether the sender has a signature at all.
        ''' </summary>
        Public Shared Function GetSignatureForSender(ByVal Sender As String, ByVal BodyFormat As String, ByVal ServerGroupId As String,
                                                     ByVal Domains As String, ByRef IsSignatureExist As Boolean) As String
            IsSignatureExist = False
            Dim email As String = If(Sender, String.Empty).Trim().ToLowerInvariant()
            If email.Length = 0 Then Return String.Empty
            Dim html, text As String
            Dim externalOnly As Boolean
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                    "SELECT TOP 1 s.HTMLSignature, s.TextSignature, s.ExternalOnly FROM HB_tblMailboxSignatures s " &
                    "INNER JOIN HB_tblMailboxSignatureUsers u ON u.SignatureId = s.SignatureId " &
                    "WHERE s.ServerGroupId = @ServerGroupId AND s.IsActive = 1 AND LOWER(u.Email) = @Email ORDER BY s.SignatureId DESC",
                    General.Param("@ServerGroupId", General.ToInt(ServerGroupId)),
                    General.Param("@Email", email))
                If Not reader.Read() Then Return String.Empty
                html = General.ToText(reader("HTMLSignature"))
                text = General.ToText(reader("TextSignature"))
                externalOnly = CBool(reader("ExternalOnly"))
            End Using
            IsSignatureExist = True

            If externalOnly Then
                Dim ownDomain As String = email.Substring(email.IndexOf("@"c) + 1)
                Dim external As Boolean = False
                For Each domain As String In If(Domains, String.Empty).Split(DomainSeparators, StringSplitOptions.RemoveEmptyEntries)
                    If Not String.Equals(domain.Trim(), ownDomain, StringComparison.OrdinalIgnoreCase) Then external = True
                Next
                If Not external Then Return String.Empty
            End If

            Dim displayName As String = General.ToText(General.ExecuteScalar(Nothing,
                "SELECT TOP 1 DisplayName FROM HB_tblADUsers WHERE LOWER(UPName) = @Email ORDER BY ADUserId",
                General.Param("@Email", email)))
            If displayName.Trim().Length = 0 Then displayName = email

            If String.Equals(If(BodyFormat, String.Empty).Trim(), "HTML", StringComparison.OrdinalIgnoreCase) Then
                Return html.Replace("%%DisplayName%%", HttpUtility.HtmlEncode(displayName)).Replace("%%Email%%", HttpUtility.HtmlEncode(email))
            End If
            Return text.Replace("%%DisplayName%%", displayName).Replace("%%Email%%", email)
        End Function

#End Region

    End Class

End Namespace
