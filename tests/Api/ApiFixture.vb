Imports RendaVik.TalriRel.DBCore

''' <summary>
''' The panel's database with the seeded API user of company 1 (employee 2) signing in as "apiuser" /
''' "ApiUser-Pass1", stored encrypted with the tests' key, from any address.
''' </summary>
Public Class ApiFixture
    Inherits PanelFixture

    Public Const Login As String = "apiuser"
    Public Const Password As String = "ApiUser-Pass1"

    Public Sub New()
        Execute("UPDATE HB_tblEmployees SET PassportLogin = @p0, PassportPassword = @p1, APIAllowedIPs = N'' WHERE EmployeeId = 2",
                SystemSettings.EncryptLogin(Login), RendaVik.TalriRel.Utility.Utility.Encrypt(Password))
    End Sub

    ''' <summary>
    ''' The service as the SOAP runtime hands a call to it: a request with a session (the client limit
    ''' of the licence in BCL) and the header the caller sent.
    ''' </summary>
    ''' <summary>The request of the last service handed out.</summary>
    Public Property Request As PanelRequest

    Public Function Service(Optional user As String = Login, Optional password As String = ApiFixture.Password,
                            Optional clientIP As String = "127.0.0.1", Optional impersonate As Integer = 0, Optional clientLimit As Integer = 0) As TalriRelService
        Request = New PanelRequest("TalriRelService.asmx", clientIP:=clientIP)
        Request.Session("BCL") = clientLimit
        Return New TalriRelService() With {.MPHeader = New MPAuthenticationHeader With {.UserName = user, .UserPassword = password, .ImpersonateAsResellerId = impersonate}}
    End Function
End Class
