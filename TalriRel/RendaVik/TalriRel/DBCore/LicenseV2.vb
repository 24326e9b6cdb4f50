Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The panel's licence: the stored licence (HB_tblLicenses), the installation id (HB_tblInstallation)
    ''' and the activation call to the licence server.
    ''' </summary>
    ''' <remarks>
    ''' A licence is stored as one row whose LicenseData holds the licence fields joined by "|", in the
    ''' order the callers index them (0 and 1 the ids sent to the activation server, 2 the licence type,
    ''' 4 the client limit, 5 the core expiry as MMddyyyy, 16 the licence key, 21 blocked, 24 private
    ''' label, and the module blocks up to 91). The current licence is the newest row with IsCurrent = 1.
    ''' Nothing here makes or checks a key: a licence comes only from the activation server's answer.
    ''' </remarks>
    Public Class LicenseV2

        ''' <summary>
        ''' The separator of the licence fields in LicenseData.
        ''' </summary>
        Public Const FieldSeparator As Char = "|"c

        ''' <summary>
        ''' The appSetting that holds the licence-activation server's address.
        ''' </summary>
        Public Const LicenseServerUrlSetting As String = "LicenseServerURL"

#Region "Stored licence"

        ''' <summary>
        ''' The current core licence as its fields, or Nothing when no licence is stored.
        ''' </summary>
        Public Function GetLicense() As String()
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT TOP 1 LicenseData FROM HB_tblLicenses WHERE IsCurrent = 1 ORDER BY LicenseId DESC")
            Dim data As String = General.ToText(value)
            If data.Trim().Length = 0 Then Return Nothing
            Return data.Split(FieldSeparator)
        End Function

        ''' <summary>
        ''' Stores what the activation server answered for a licence key as the current licence: the
        ''' earlier rows stop being current, a new row keeps the answer. IsActivated records whether
        ''' the answer came from an online activation.
        ''' </summary>
        Public Sub UpdateLicense(ByVal LicenseKey As String, ByVal LicenseData As String, ByVal IsActivated As Boolean)
            If String.IsNullOrWhiteSpace(LicenseData) Then
                Throw New ArgumentException("The activation answer is empty.", NameOf(LicenseData))
            End If
            General.InTransaction(
                Sub(cmd)
                    General.ExecuteNonQuery(cmd, "UPDATE HB_tblLicenses SET IsCurrent = 0 WHERE IsCurrent = 1")
                    General.ExecuteNonQuery(cmd,
                        "INSERT INTO HB_tblLicenses (LicenseKey, LicenseData, IsActivated, IsCurrent, UpdatedDate) " &
                        "VALUES (@LicenseKey, @LicenseData, @IsActivated, 1, GETDATE())",
                        General.Param("@LicenseKey", If(LicenseKey, String.Empty)),
                        General.Param("@LicenseData", LicenseData.Trim()),
                        General.Param("@IsActivated", IsActivated))
                End Sub)
        End Sub

        ''' <summary>
        ''' The id of this installation: generated once (32 hexadecimal characters) and kept in the
        ''' database, so every node of a farm reports the same id.
        ''' </summary>
        Public Function GetInstallationId() As String
            Const query As String = "SELECT TOP 1 InstallationId FROM HB_tblInstallation ORDER BY Id"
            Dim id As String = General.ToText(General.ExecuteScalar(Nothing, query))
            If id.Length > 0 Then Return id
            General.ExecuteNonQuery(Nothing,
                "INSERT INTO HB_tblInstallation (InstallationId, CreatedDate) VALUES (@InstallationId, GETDATE())",
                General.Param("@InstallationId", Guid.NewGuid().ToString("N").ToUpperInvariant()))
            ' Two nodes may insert at once; the first row wins for both.
            Return General.ToText(General.ExecuteScalar(Nothing, query))
        End Function

#End Region

#Region "Licence use"

        ''' <summary>
        ''' The Mailbox Signature Licences in use: the distinct mailbox addresses given an active e-mail
        ''' signature (HB_tblMailboxSignatureUsers of active HB_tblMailboxSignatures).
        ''' </summary>
        Public Shared Function GetSignatureUseCount() As Integer
            Return General.ToInt(General.ExecuteScalar(Nothing,
                "SELECT COUNT(DISTINCT LOWER(u.Email)) FROM HB_tblMailboxSignatureUsers u " &
                "INNER JOIN HB_tblMailboxSignatures s ON s.SignatureId = u.SignatureId WHERE s.IsActive = 1"))
        End Function

#End Region

#Region "Activation"

        ''' <summary>
        ''' Asks the licence-activation server (appSetting LicenseServerURL) to activate a product of this
        ''' installation and returns its answer (the licence fields joined by "|"). When the server
        ''' refuses, the exception carries the server's message.
        ''' </summary>
        ''' <param name="ClientId">Licence field 0.</param>
        ''' <param name="LicenseId">Licence field 1.</param>
        ''' <param name="InstallationId">This installation's id.</param>
        ''' <param name="EncLicenseKey">The obfuscated key the caller built.</param>
        ''' <param name="LicenseKey">The licence key (licence field 16).</param>
        ''' <param name="Product">"control" for the panel, "Ex" for the Exchange licence.</param>
        ''' <param name="ProductData">Extra JSON for the product (e.g. {"ExProductId":3,…}), or Nothing.</param>
        Public Shared Function ActivateLicenseViaWrapper(ByVal ClientId As Integer, ByVal LicenseId As Integer,
                                                         ByVal InstallationId As String, ByVal EncLicenseKey As String,
                                                         ByVal LicenseKey As String, ByVal Product As String,
                                                         ByVal ProductData As String) As String
            Dim url As String = General.RequiredAppSetting(LicenseServerUrlSetting, "the licence server's address")

            Dim body As New Newtonsoft.Json.Linq.JObject()
            body("clientId") = ClientId
            body("licenseId") = LicenseId
            body("installationId") = If(InstallationId, String.Empty)
            body("key") = If(EncLicenseKey, String.Empty)
            body("licenseKey") = If(LicenseKey, String.Empty)
            body("product") = If(Product, String.Empty)
            body("productData") = If(ProductData, String.Empty)
            Dim answer As String
            Try
                answer = JsonHttp.Post(url, body)
            Catch refused As JsonHttp.RefusedException
                ' The server's own message, e.g. why the licence cannot be activated.
                Throw New InvalidOperationException(refused.Message, refused)
            End Try
            If String.IsNullOrWhiteSpace(answer) Then
                Throw New InvalidOperationException("The licence server gave an empty answer.")
            End If
            Return answer.Trim()
        End Function

#End Region

    End Class

End Namespace
