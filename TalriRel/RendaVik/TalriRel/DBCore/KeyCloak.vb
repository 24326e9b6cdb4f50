Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The tokens of accounts signed in through KeyCloak (HB_tblKeyCloakAuthUsers), one row per
    ''' account. The account is the session's audit account text ("LoginType|Email|CustomerId…",
    ''' decrypted). The access, refresh and id tokens are stored encrypted and read back encrypted
    ''' (callers decrypt them). The KeyCloak sign-in itself (the realm's address, client, sign-out) is
    ''' the root-level KeyCloak class.
    ''' </summary>
    Public Class KeyCloak

        ''' <summary>
        ''' The stored KeyCloak sign-in of an account: UserName, AuthLevel, KCT (access token), KCRT
        ''' (refresh token), IDT (id token), each encrypted, LogInDate and UpdatedDate. No row when the
        ''' account has none.
        ''' </summary>
        Public Shared Function GetKeyCloakAuthUser(ByVal UserName As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT UserName, AuthLevel, KCT, KCRT, IDT, LogInDate, UpdatedDate FROM HB_tblKeyCloakAuthUsers WHERE UserName = @UserName",
                General.Param("@UserName", General.ToText(UserName)))
        End Function

        ''' <summary>
        ''' Stores an account's KeyCloak sign-in, replacing the one it had: the sign-in's level, the
        ''' tokens (given in clear, stored encrypted), when the account signed in and when the tokens
        ''' were saved.
        ''' </summary>
        ''' <param name="KCT">The access token.</param>
        ''' <param name="KCRT">The refresh token.</param>
        ''' <param name="IDT">The id token (sent back when signing out of KeyCloak).</param>
        Public Shared Sub InsertKeyCloakAuthUser(ByVal UserName As Object, ByVal AuthLevel As Integer, ByVal KCT As String, ByVal KCRT As String,
                                                 ByVal LogInDate As Date, ByVal UpdatedDate As Date, ByVal IDT As String)
            Dim account As String = General.ToText(UserName)
            If account.Length = 0 Then
                Throw New ArgumentException("A KeyCloak sign-in needs the account it belongs to.", NameOf(UserName))
            End If
            General.InTransaction(
                Sub(cmd)
                    General.ExecuteNonQuery(cmd, "DELETE FROM HB_tblKeyCloakAuthUsers WHERE UserName = @UserName",
                        General.Param("@UserName", account))
                    General.ExecuteNonQuery(cmd,
                        "INSERT INTO HB_tblKeyCloakAuthUsers (UserName, AuthLevel, KCT, KCRT, IDT, LogInDate, UpdatedDate) " &
                        "VALUES (@UserName, @AuthLevel, @KCT, @KCRT, @IDT, @LogInDate, @UpdatedDate)",
                        General.Param("@UserName", account),
                        General.Param("@AuthLevel", AuthLevel),
                        General.Param("@KCT", Utility.Utility.Encrypt(KCT)),
                        General.Param("@KCRT", Utility.Utility.Encrypt(KCRT)),
                        General.Param("@IDT", Utility.Utility.Encrypt(IDT)),
                        General.Param("@LogInDate", LogInDate),
                        General.Param("@UpdatedDate", UpdatedDate))
                End Sub)
        End Sub

        ''' <summary>
        ''' True when the current session's account signed in through KeyCloak: it has a stored
        ''' KeyCloak sign-in with an access token. False outside a request, without a session or a
        ''' signed-in account.
        ''' </summary>
        Public Shared Function LoggedInKeyCloak() As Boolean
            Dim context As HttpContext = HttpContext.Current
            If context Is Nothing OrElse context.Session Is Nothing Then Return False
            Dim encrypted As String = General.ToText(context.Session("AuditAccount"))
            If encrypted.Length = 0 Then Return False
            Dim account As String
            Try
                account = Utility.Utility.Decrypt(encrypted)
            Catch ex As FormatException
                Return False
            Catch ex As System.Security.Cryptography.CryptographicException
                Return False
            End Try
            Dim value As Object = General.ExecuteScalar(Nothing,
                "SELECT COUNT(*) FROM HB_tblKeyCloakAuthUsers WHERE UserName = @UserName AND KCT <> ''",
                General.Param("@UserName", account))
            Return General.ToInt(value) > 0
        End Function

    End Class

End Namespace
