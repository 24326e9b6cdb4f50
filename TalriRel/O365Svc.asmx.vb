Imports System.Web
Imports System.Web.Services
Imports RendaVik.TalriRel.DBCore
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Serialization
Imports RendaVik.O365.DataModels, RendaVik
Imports System.IO
Imports System.Runtime.Serialization.Json
Imports Newtonsoft.Json

''' <summary>
''' The ScriptService attribute lets page script call these methods and get JSON back; each method
''' below uses EnableSession so it can compare the caller's token with Session.SessionID.
''' </summary>
<System.Web.Script.Services.ScriptService()> _
<System.Web.Services.WebService(Namespace:="http://rendavik.com/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class O365Svc
    Inherits WebService


    <WebMethod(EnableSession:=True)>
    Public Function GetUserMemberShipInfo(ActionParameters As String) As List(Of String)
        ' The raw argument is sanitized before it is decrypted into the parameter list; every
        ' method in this class follows this same first step.
        ActionParameters = RendaVik.TalriRel.Utility.Utility.Sanitize(ActionParameters)
        Dim result As New List(Of String)
        Try
            ' The decrypted list is read by position: item 0 is checked against the session, items
            ' 1 and 3 pick the synced user or mailbox record, and GetMailboxDelegates also reads
            ' item 4.
            Dim paramList = BusinessObjects.O365.Common.GetListOfParametersFromEncryptedString(ActionParameters)
            If BusinessObjects.O365.Common.IsAuthenticate(paramList(0), Session.SessionID) Then
                Dim teanatUser As UserEntity = BusinessObjects.O365.UserOperations.GetSyncdUserFromDB(paramList(1), paramList(3))
                ' An unknown user, or one whose MemberOf is Nothing or empty, gives an empty list
                ' rather than Nothing, so callers can always enumerate the result.
                If teanatUser IsNot Nothing AndAlso teanatUser.MemberOf IsNot Nothing AndAlso teanatUser.MemberOf.Count > 0 Then
                    result = teanatUser.MemberOf
                Else
                    result = New List(Of String)
                End If
            Else
                result = New List(Of String)
            End If
        Catch ex As Exception
            result = New List(Of String)
        End Try
        Return result
    End Function

    <WebMethod(EnableSession:=True)>
    Public Function GetMailboxDelegates(ActionParameters As String) As List(Of String)
        ActionParameters = RendaVik.TalriRel.Utility.Utility.Sanitize(ActionParameters)
        Dim result As New List(Of String)
        Try
            Dim paramList = BusinessObjects.O365.Common.GetListOfParametersFromEncryptedString(ActionParameters)
            If BusinessObjects.O365.Common.IsAuthenticate(paramList(0), Session.SessionID) Then

                ' Item 4 must be numeric; a value such as "abc" makes Convert.ToInt32 throw, and
                ' the Catch below turns that into an empty list.
                Dim type As O365.DataModels.Constants.MailboxDelegateType = Convert.ToInt32(paramList(4))

                Dim teanatMailbox As MailboxEntity = BusinessObjects.O365.MailboxOperations.GetSyncdMailboxFromDB(paramList(1), paramList(3))
                Dim delegates As List(Of O365.DataModels.Constants.MailboxDelegate) = Nothing
                If teanatMailbox IsNot Nothing AndAlso teanatMailbox.MailboxDelegates IsNot Nothing Then
                    ' FindAll returns a new list holding only delegates of the requested type,
                    ' which is empty when none match.
                    delegates = teanatMailbox.MailboxDelegates.FindAll(Function(x) x.DelegateType = type)
                End If
                If delegates Is Nothing Then delegates = New List(Of O365.DataModels.Constants.MailboxDelegate)
                For Each teamsDel In delegates
                    ' Each entry joins the delegate's Identity and ObjectId with a pipe, so an
                    ' identity X with object id Y is sent as "X|Y"; client script must split on
                    ' "|" to recover both parts.
                    result.Add(teamsDel.Identity & "|" & teamsDel.ObjectId.ToString)
                Next
            Else
                result = New List(Of String)
            End If
        Catch ex As Exception
            result = New List(Of String)
        End Try
        Return result
    End Function

    <WebMethod(EnableSession:=True)>
    Public Function GetMailboxAutomaticReply(ActionParameters As String) As RendaVik.O365.DataModels.Constants.AutomaticReply
        ActionParameters = RendaVik.TalriRel.Utility.Utility.Sanitize(ActionParameters)
        ' Unlike the methods that return strings, this one hands the object back unencrypted and
        ' the script service serializes it; every failure path returns a new default
        ' AutomaticReply instead of Nothing.
        Dim result As Constants.AutomaticReply
        Try
            Dim paramList = BusinessObjects.O365.Common.GetListOfParametersFromEncryptedString(ActionParameters)
            If BusinessObjects.O365.Common.IsAuthenticate(paramList(0), Session.SessionID) Then
                Dim teanatMailbox As MailboxEntity = BusinessObjects.O365.MailboxOperations.GetSyncdMailboxFromDB(paramList(1), paramList(3))
                If teanatMailbox IsNot Nothing AndAlso teanatMailbox.AutomaticReplies IsNot Nothing Then
                    result = teanatMailbox.AutomaticReplies
                Else
                    result = New Constants.AutomaticReply
                End If
            Else
                result = New Constants.AutomaticReply
            End If
        Catch ex As Exception
            result = New Constants.AutomaticReply
        End Try
        Return result
    End Function

    <WebMethod(EnableSession:=True)>
    Public Function GetMailboxCalendarPermission(ActionParameters As String) As String
        ActionParameters = RendaVik.TalriRel.Utility.Utility.Sanitize(ActionParameters)
        ' Every branch below assigns a non-Nothing value, so the serialization after the Try
        ' always has an object whose type it can take.
        Dim result As Constants.CalendarPermission
        Try
            Dim paramList = BusinessObjects.O365.Common.GetListOfParametersFromEncryptedString(ActionParameters)
            If BusinessObjects.O365.Common.IsAuthenticate(paramList(0), Session.SessionID) Then
                Dim teanatMailbox As MailboxEntity = BusinessObjects.O365.MailboxOperations.GetSyncdMailboxFromDB(paramList(1), paramList(3))
                If teanatMailbox IsNot Nothing AndAlso teanatMailbox.CalendarPermissions IsNot Nothing Then
                    result = teanatMailbox.CalendarPermissions
                Else
                    result = New Constants.CalendarPermission
                End If
            Else
                result = New Constants.CalendarPermission
            End If
        Catch ex As Exception
            result = New Constants.CalendarPermission
        End Try
        ' The serializer is built from the runtime type of result, so a derived type is written
        ' with its own data contract.
        Dim serializer As New DataContractJsonSerializer(result.[GetType]())
        Dim memStream As New MemoryStream()
        serializer.WriteObject(memStream, result)
        ' The stream holds UTF-8 bytes, so the JSON text is recovered by decoding those bytes
        ' before the stream is closed.
        Dim jsonString As String = System.Text.Encoding.UTF8.GetString(memStream.ToArray())
        memStream.Close()
        ' The caller receives encrypted JSON and must decrypt it before parsing;
        ' GetMailboxBookingOptions returns its result the same way.
        Return RendaVik.TalriRel.Utility.Utility.Encrypt(jsonString)
    End Function

    <WebMethod(EnableSession:=True)>
    Public Function GetMailboxBookingOptions(ActionParameters As String) As String
        ActionParameters = RendaVik.TalriRel.Utility.Utility.Sanitize(ActionParameters)
        Dim result As Constants.BookingOption
        Try
            Dim paramList = BusinessObjects.O365.Common.GetListOfParametersFromEncryptedString(ActionParameters)
            If BusinessObjects.O365.Common.IsAuthenticate(paramList(0), Session.SessionID) Then
                Dim teanatMailbox As MailboxEntity = BusinessObjects.O365.MailboxOperations.GetSyncdMailboxFromDB(paramList(1), paramList(3))
                If teanatMailbox IsNot Nothing AndAlso teanatMailbox.BookingOptions IsNot Nothing Then
                    result = teanatMailbox.BookingOptions
                Else
                    result = New Constants.BookingOption
                End If
            Else
                result = New Constants.BookingOption
            End If
        Catch ex As Exception
            result = New Constants.BookingOption
        End Try
        ' This method uses Json.NET with indented output and the declared BookingOption type
        ' rather than DataContractJsonSerializer, so its JSON layout can differ from the
        ' calendar-permission result.
        Dim settings As JsonSerializerSettings
        settings = New JsonSerializerSettings() With {
                    .Formatting = Formatting.Indented
                    }
        Dim jsonString As String = JsonConvert.SerializeObject(result, GetType(Constants.BookingOption), settings)
        Return RendaVik.TalriRel.Utility.Utility.Encrypt(jsonString)
    End Function


End Class

''' <summary>
''' Loads OpenID Connect client settings from company settings row 1 and uses them to log a user out
''' at the issuer or to refresh the user's stored tokens; both methods depend on the fields the
''' constructor fills.
''' </summary>
Public Class KeyCloak
    ''' <summary>
    ''' Base address of the identity issuer; the "/protocol/openid-connect" endpoints are appended
    ''' to it, and an empty value turns off both logoff and the session check.
    ''' </summary>
    Public Property KCIssuer As String = ""
    ''' <summary>
    ''' Sent as client_id in the refresh-token request.
    ''' </summary>
    Public Property KCCId As String = ""
    ''' <summary>
    ''' Sent as client_secret in the refresh-token request.
    ''' </summary>
    Public Property KCCS As String = ""
    Public Property KCAR As Boolean = True
    ''' <summary>
    ''' When True, KeyCLoakLogOff redirects the browser to the issuer's logout endpoint after
    ''' updating the token row.
    ''' </summary>
    Public Property KCSOK As Boolean = True
    ''' <summary>
    ''' Client addresses for which the issuer steps are skipped; entries may be separated by commas,
    ''' semicolons, pipes, spaces, tabs or line breaks.
    ''' </summary>
    Public Property SkipKeyCloakIPAddresses As String = String.Empty
    Public Property KCAuthUsingCPAccount As Boolean = False

    Public Sub New()
        Dim ir As SqlClient.SqlDataReader = Nothing
        ir = DBCore.SystemSettings.GetCompanySettings(1)
        ' The result of Read is not checked; with no row, the first column access throws and every
        ' property keeps its default.
        ir.Read()
        ' The empty Catch stops loading at the first failing column while keeping values already
        ' set; for example, a DBNull in SkipKeyCloakIPAddresses leaves KCAuthUsingCPAccount at
        ' False even when the database holds True.
        Try
            Me.KCIssuer = Utility.Decrypt(ir("KCIssuer"))
            Me.KCCId = Utility.Decrypt(ir("KCCId"))
            Me.KCCS = Utility.Decrypt(ir("KCCS"))
            Me.KCAR = ir("KCAR")
            Me.KCSOK = ir("KCSOK")
            Me.SkipKeyCloakIPAddresses = ir("SkipKeyCloakIPAddresses")
            Me.KCAuthUsingCPAccount = ir("KCAuthUsingCPAccount")
        Catch
        End Try
        ir.Close()
    End Sub

    ''' <summary>
    ''' Returns True only on the path that redirects to the issuer; a missing issuer, a localhost
    ''' host, an excluded client IP or no stored access token all give False.
    ''' </summary>
    Public Function KeyCLoakLogOff() As Boolean
        Try
            Dim ir As SqlClient.SqlDataReader = Nothing
            If Not String.IsNullOrEmpty(KCIssuer) AndAlso
               Not System.Web.HttpContext.Current.Request.Url.Host.ToLower.Contains("localhost") AndAlso
               Not IsClientIPExcludedFromUsage(Helper.GetClientIPsList().ToArray()) Then
                Dim KCT As String = "" ' Access Token
                Dim KCRT As String = "" ' Refresh Token
                Dim IDT As String = "" 'ID Token
                Dim AuthLevel As Integer = 0
                Dim LatestLogIn As DateTime = DateTime.Now
                Dim TokenStartAt As DateTime = DateTime.Now
                Dim op As New CustomPage
                'Get Existing Token Data from KeyCloak Table Based On UserName
                Try
                    ' The token row is looked up by the decrypted "AuditAccount" session value,
                    ' and each stored token is decrypted as it is read.
                    ir = DBCore.KeyCloak.GetKeyCloakAuthUser(Utility.Decrypt(System.Web.HttpContext.Current.Session("AuditAccount")))
                    ir.Read()
                    KCT = Utility.Decrypt(ir("KCT"))
                    KCRT = Utility.Decrypt(ir("KCRT"))
                    IDT = Utility.Decrypt(ir("IDT"))
                    AuthLevel = ir("AuthLevel")
                    LatestLogIn = ir("LogInDate")
                Catch ex As Exception

                Finally
                    If ir IsNot Nothing Then ir.Close()
                End Try
                ' Without a stored access token, there is no issuer session to end, so nothing is
                ' written and no redirect happens.
                If KCT = "" Then
                    Return False
                End If
                ' The row is written back with the current time as the sixth argument, where
                ' CheckKeyCloakSessionActive passes the original login date instead.
                DBCore.KeyCloak.InsertKeyCloakAuthUser(Utility.Decrypt(System.Web.HttpContext.Current.Session("AuditAccount")), AuthLevel, KCT, KCRT, LatestLogIn, DateTime.Now, IDT)
                ' Go to KeyCloak Server to log out user from there
                If KCSOK Then
                    ' Trimming the trailing slash keeps a single "/" before "protocol" whether or
                    ' not the stored issuer ends with one; the ID token is passed as
                    ' id_token_hint.
                    System.Web.HttpContext.Current.Response.Redirect(Me.KCIssuer.TrimEnd("/") & "/protocol/openid-connect/logout?id_token_hint=" & IDT)
                    Return True
                End If

            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns False only when the issuer rejects the refresh request; a missing issuer, localhost,
    ''' an excluded IP, no stored token or any exception all count as still active.
    ''' </summary>
    Public Function CheckKeyCloakSessionActive() As Boolean
        Try
            Dim ir As SqlClient.SqlDataReader = Nothing
            If Not String.IsNullOrEmpty(KCIssuer) AndAlso
                Not System.Web.HttpContext.Current.Request.Url.Host.ToLower.Contains("localhost") AndAlso
                Not IsClientIPExcludedFromUsage(Helper.GetClientIPsList().ToArray()) Then

                Dim KCT As String = "" ' Access Token
                Dim KCRT As String = "" ' Refresh Token
                Dim IDT As String = "" 'ID Token
                Dim AuthLevel As Integer = 0
                Dim LatestLogIn As DateTime = DateTime.Now
                Dim TokenStartAt As DateTime = DateTime.Now
                'Get Existing Token Data from KeyCloak Table Based On UserName
                Try
                    ir = DBCore.KeyCloak.GetKeyCloakAuthUser(Utility.Decrypt(System.Web.HttpContext.Current.Session("AuditAccount")))
                    ir.Read()
                    KCT = Utility.Decrypt(ir("KCT"))
                    KCRT = Utility.Decrypt(ir("KCRT"))
                    IDT = Utility.Decrypt(ir("IDT"))
                    AuthLevel = ir("AuthLevel")
                    LatestLogIn = ir("LogInDate")
                Catch
                Finally
                    If ir IsNot Nothing Then ir.Close()
                End Try
                ' A user with no stored access token never signed in through the issuer, so the
                ' session is treated as active.
                If KCT = "" Then
                    Return True
                Else
                    'lets check if new token is being generated or not scenario:  if token expiry is 1 min but idle timer is 5 then we should check if token is still active
                    Dim httpheaders As New Dictionary(Of String, String)
                    httpheaders.Add("Content-Type", "application/x-www-form-urlencoded")
                    httpheaders.Add("Accept", "application/json; charset=utf-8")
                    Dim authURL As String = Me.KCIssuer.TrimEnd("/") & "/protocol/openid-connect/token"
                    ' Builds a form-encoded refresh_token grant body that carries the client id
                    ' and secret, requests the openid scope and adds the URL-encoded site base
                    ' address as redirect_uri.
                    Dim RestParameters As String = "grant_type=refresh_token&"
                    RestParameters &= "refresh_token=" & KCRT & "&"
                    RestParameters &= "client_id=" & Me.KCCId & "&"
                    RestParameters &= "client_secret=" & Me.KCCS
                    RestParameters &= "&scope=openid" & "&redirect_uri=" & System.Web.HttpUtility.UrlEncode(DBCore.Common.GetBaseURL("1").TrimEnd("/") & "/")
                    Dim ex As RendaVik.O365.DataModels.Entities.CSP.Output.CSPRequestError
                    Dim restresult As String = BusinessObjects.RestRequestHelper.ProcessRestRequest(authURL, "POST", RestParameters, httpheaders, ex)

                    ' An error object that comes back with a non-empty Code is taken as a sign
                    ' that the issuer ended the session.
                    If Not ex Is Nothing AndAlso Not String.IsNullOrEmpty(ex.Code) Then 'Session is not Active Anymore
                        'Auth has failed mainly due to inactivity
                        Return False
                    Else
                        ' On success, the new access, refresh and ID tokens in the JSON response
                        ' replace the old ones.
                        Dim jresult As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(restresult)
                        KCT = jresult.Item("access_token")
                        KCRT = jresult.Item("refresh_token")
                        IDT = jresult.Item("id_token")
                        ' The stored login date is passed for both date arguments, so a refresh
                        ' keeps the original login time.
                        DBCore.KeyCloak.InsertKeyCloakAuthUser(Utility.Decrypt(System.Web.HttpContext.Current.Session("AuditAccount")), AuthLevel, KCT, KCRT, LatestLogIn, LatestLogIn, IDT)
                    End If
                    Return True
                End If

            End If
        Catch ex As Exception

        End Try
        Return True
    End Function

    Public Function IsClientIPExcludedFromUsage(ByVal clientIpAddresses As String()) As Boolean
        Dim excludedIP As Boolean = False
        If Not String.IsNullOrEmpty(SkipKeyCloakIPAddresses) Then
            ' RemoveEmptyEntries drops the blanks left by repeated separators such as ", ", so
            ' they can never match.
            Dim skipList As String() = SkipKeyCloakIPAddresses.Split(New Char() {","c, ";"c, "|"c, " "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            For Each clientIP As String In clientIpAddresses
                ' Blank client entries are skipped; the comparison trims both sides and ignores
                ' case, so hexadecimal IPv6 letters match in either case.
                If Not String.IsNullOrWhiteSpace(clientIP) AndAlso Array.Exists(skipList, Function(s) String.Equals(s.Trim(), clientIP.Trim(), StringComparison.OrdinalIgnoreCase)) Then
                    excludedIP = True
                    Exit For
                End If
            Next
        End If
        Return excludedIP
    End Function
End Class
