Imports System.Net.Http
Imports RendaVik.TalriRel.Utility

''' <summary>
''' The panel's database (PanelFixture) with the sign-in stand-ins: KeyCloak (stubs/KeyCloak) with the panel's client
''' and one user, set as company 1's KeyCloak sign-in, and the administrator's credentials under the tests' key.
''' </summary>
Public Class SignInFixture
    Inherits PanelFixture
    Implements IDisposable

    Public Const KeyCloakUser As String = "admin@talrirel.example", KeyCloakPassword As String = "KC-Pass-1"
    Private ReadOnly _keyCloak As StandInProcess

    Public Sub New()
        _keyCloak = New StandInProcess("KeyCloak stand-in", StandInProcess.BuiltDll("KeyCloak"), $"--client talrirel:kc-secret --user {KeyCloakUser}:{KeyCloakPassword}")
        Execute("UPDATE HB_tblCompanySettings SET KCIssuer = @p0, KCCId = @p1, KCCS = @p2, KCSOK = 1 WHERE CompanyId = 1",
                Encrypt(Issuer), Encrypt("talrirel"), Encrypt("kc-secret"))
        ' The seed's values are encrypted with Web.config's key; the tests have their own.
        Execute("UPDATE HB_tblEmployees SET PassportLogin = @p0, PassportPassword = @p1 WHERE EmployeeId = 1",
                Encrypt("admin@talrirel.example"), Encrypt("TalriRel-Admin1"))
    End Sub

    ''' <summary>The KeyCloak realm's address (the issuer).</summary>
    Public ReadOnly Property Issuer As String
        Get
            Return $"http://127.0.0.1:{_keyCloak.Port}/realms/talrirel"
        End Get
    End Property

    ''' <summary>Sends a form to the KeyCloak stand-in and returns its answer (as a browser's sign-in would).</summary>
    Public Shared Function Post(url As String, form As Dictionary(Of String, String)) As HttpResponseMessage
        Using client As New HttpClient()
            Return client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        End Using
    End Function

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        _keyCloak.Dispose()
        MyBase.Dispose()
    End Sub
End Class
