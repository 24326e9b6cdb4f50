' KeyCloak stand-in: this program stands in for the KeyCloak server (an OpenID Connect provider) the panel signs its
' users in through (class KeyCloak in O365Svc.asmx.vb: the issuer, client id and secret of company 1's settings),
' which can't be had on this machine. It serves one realm with the OpenID Connect calls the panel makes:
'   POST {issuer}/protocol/openid-connect/token   grant_type=password (a sign-in: username, password) or
'                                                  grant_type=refresh_token (refresh_token), with client_id and
'                                                  client_secret; answers access_token, refresh_token, id_token…
'   GET  {issuer}/protocol/openid-connect/logout  id_token_hint (and post_logout_redirect_uri): ends the session.
' Sessions are kept in memory: a refresh token is good once (each refresh hands out a new one) and only while its
' session lives; a session ends at logout or after --idle seconds without a refresh.

Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json.Nodes

''' <summary>
''' The stand-in's entry point and HTTP front.
''' </summary>
''' <remarks>
''' Usage: KeyCloak --port N --client ID:SECRET --user LOGIN:PASSWORD [--user …] [--realm NAME] [--idle SECONDS]
''' [--parent-pid N]. --port 0 takes any free port. The realm (default "talrirel") makes the issuer
''' http://127.0.0.1:PORT/realms/NAME. --parent-pid ends the program when that process ends. The first line on
''' standard output is "KeyCloak listening on 127.0.0.1:PORT" (the listening loop is stubs/HttpStandIn's).
''' </remarks>
Public Module Program

    ''' <summary>A signed-in user's session: its current tokens and when it was last used.</summary>
    Private Class Session
        Public Id As String
        Public User As String
        Public AccessToken As String
        Public RefreshToken As String
        ''' <summary>Every id token handed out in the session: any of them names it at logout.</summary>
        Public ReadOnly IdTokens As New List(Of String)
        Public LastUsed As DateTime
    End Class

    Private ReadOnly Users As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Sessions As New ConcurrentDictionary(Of String, Session)
    Private ReadOnly Lock As New Object
    Private _clientId As String, _clientSecret As String, _realm As String = "talrirel"
    Private _idle As Integer = 1800

    Public Function Main(args As String()) As Integer
        Dim port As Integer? = Nothing, parentPid As Integer? = Nothing
        Try
            Dim i = 0
            While i < args.Length
                Dim value = args(i + 1)
                Select Case args(i)
                    Case "--port" : port = Integer.Parse(value)
                    Case "--realm" : _realm = value
                    Case "--idle" : _idle = Integer.Parse(value)
                    Case "--parent-pid" : parentPid = Integer.Parse(value)
                    Case "--client" : _clientId = value.Split(":"c)(0) : _clientSecret = value.Substring(value.IndexOf(":"c) + 1)
                    Case "--user" : Users(value.Substring(0, value.IndexOf(":"c))) = value.Substring(value.IndexOf(":"c) + 1)
                    Case Else : Throw New ArgumentException($"unknown argument {args(i)}")
                End Select
                i += 2
            End While
            If port Is Nothing OrElse _clientId Is Nothing Then Throw New ArgumentException("--port and --client are needed")
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
            Console.Error.WriteLine($"KeyCloak: {ex.Message}")
            Console.Error.WriteLine("usage: KeyCloak --port N --client ID:SECRET --user LOGIN:PASSWORD [--realm NAME] [--idle SECONDS] [--parent-pid N]")
            Return 2
        End Try

        Return HttpStandIn.ServeRequests("KeyCloak", port.Value, parentPid, AddressOf Serve)
    End Function

    ''' <summary>Answers one request.</summary>
    Private Sub Serve(context As HttpListenerContext)
        Dim request = context.Request
        Dim status = 200, body As String, contentType = "application/json"
        Dim prefix = $"/realms/{_realm}/protocol/openid-connect/"
        Try
            Dim form As Specialized.NameValueCollection
            Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
                form = Web.HttpUtility.ParseQueryString(reader.ReadToEnd())
            End Using
            Dim path = request.Url.AbsolutePath
            If path = prefix & "token" AndAlso request.HttpMethod = "POST" Then
                body = Token(form).ToJsonString()
            ElseIf path = prefix & "logout" Then
                Dim query = If(request.HttpMethod = "POST", form, request.QueryString)
                Logout(query("id_token_hint"), query("refresh_token"))
                Dim redirect = query("post_logout_redirect_uri")
                If Not String.IsNullOrEmpty(redirect) Then
                    context.Response.Redirect(redirect)
                    status = 302
                End If
                body = "<html><body>You are logged out.</body></html>"
                contentType = "text/html"
            Else
                Throw New OidcException(404, "unknown_path", $"No such endpoint: {request.HttpMethod} {path}")
            End If
        Catch ex As OidcException
            status = ex.Status
            body = New JsonObject From {{"error", ex.Code}, {"error_description", ex.Message}}.ToJsonString()
        End Try
        HttpStandIn.Reply(context, status, contentType & "; charset=utf-8", body)
    End Sub

    ''' <summary>The token endpoint: a sign-in with a password, or a refresh.</summary>
    Private Function Token(form As Specialized.NameValueCollection) As JsonObject
        If form("client_id") <> _clientId OrElse form("client_secret") <> _clientSecret Then
            Throw New OidcException(401, "unauthorized_client", "Invalid client or Invalid client credentials")
        End If
        Dim session As Session
        SyncLock Lock
            Select Case form("grant_type")
                Case "password"
                    Dim password As String = Nothing
                    If Not Users.TryGetValue(If(form("username"), ""), password) OrElse password <> form("password") Then
                        Throw New OidcException(401, "invalid_grant", "Invalid user credentials")
                    End If
                    session = New Session With {.Id = Guid.NewGuid().ToString(), .User = form("username")}
                    Sessions(session.Id) = session
                Case "refresh_token"
                    session = Sessions.Values.FirstOrDefault(Function(s) s.RefreshToken = form("refresh_token"))
                    If session Is Nothing Then Throw New OidcException(400, "invalid_grant", "Invalid refresh token")
                    If (DateTime.UtcNow - session.LastUsed).TotalSeconds > _idle Then
                        Sessions.TryRemove(session.Id, Nothing)
                        Throw New OidcException(400, "invalid_grant", "Session not active")
                    End If
                Case Else
                    Throw New OidcException(400, "unsupported_grant_type", $"Unsupported grant_type {form("grant_type")}")
            End Select
            session.AccessToken = NewToken()
            session.RefreshToken = NewToken()
            session.IdTokens.Add(NewToken())
            session.LastUsed = DateTime.UtcNow
        End SyncLock
        Return New JsonObject From {
            {"access_token", session.AccessToken}, {"expires_in", 300}, {"refresh_expires_in", _idle},
            {"refresh_token", session.RefreshToken}, {"token_type", "Bearer"}, {"id_token", session.IdTokens.Last()},
            {"session_state", session.Id}, {"scope", "openid profile email"}}
    End Function

    ''' <summary>Ends the session an id token or refresh token belongs to.</summary>
    Private Sub Logout(idToken As String, refreshToken As String)
        SyncLock Lock
            Dim session = Sessions.Values.FirstOrDefault(Function(s) (Not String.IsNullOrEmpty(idToken) AndAlso s.IdTokens.Contains(idToken)) OrElse
                                                                 (Not String.IsNullOrEmpty(refreshToken) AndAlso s.RefreshToken = refreshToken))
            If session Is Nothing Then Throw New OidcException(400, "invalid_request", "No session for this token")
            Sessions.TryRemove(session.Id, Nothing)
        End SyncLock
    End Sub

    Private Function NewToken() As String
        Return Convert.ToBase64String(RandomNumberGenerator.GetBytes(32)).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    ''' <summary>An OpenID Connect error answer: HTTP status, error code and description.</summary>
    Private Class OidcException
        Inherits Exception
        Public ReadOnly Status As Integer, Code As String
        Public Sub New(status As Integer, code As String, message As String)
            MyBase.New(message)
            Me.Status = status : Me.Code = code
        End Sub
    End Class

End Module
