' Exposes GetSignature as a session-enabled script web method returning JSON, which looks up a
' mail signature for a client server identified by the caller's IP. The work runs in guarded
' phases: licence checks and decryption of the request, then signature lookup, then packaging of
' the reply. The request is base64 text encrypted with a per-server key taken from a matching
' settings row, and the reply is JSON encrypted with that same key and base64 encoded. Each
' failure in the first two phases is logged to a daily file, and the caller gets an empty string.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DBCore
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

<System.Web.Script.Services.ScriptService()> _
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ExTAgent
    Inherits System.Web.Services.WebService

    <WebMethod(EnableSession:=True)>
    <System.Web.Script.Services.ScriptMethod(ResponseFormat:=System.Web.Script.Services.ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function GetSignature(ByVal EmailInfo As String) As String

        EmailInfo = Utility.Sanitize(EmailInfo)
        ' The log name gets a dd_MMM_yyyy suffix from the current date, giving one file per day.
        Dim LogFileName As String = Utility.GetLogFolder.TrimEnd("\") & "\EmailSignProcessing"
        LogFileName = String.Format("{0}_{1:dd_MMM_yyyy}.txt", LogFileName, DateTime.Now)

        Dim sender As String = ""
        Dim bodyFormat As String = ""
        Dim domains As String = ""
        Dim clientIP As String = ""
        Dim secureKey As String = ""
        Dim ExTUsername As String = ""
        Dim ExTPassword As String = ""
        Dim groupId As String = ""

        Try

            '' Check Feature is enabled or not
            If Session("ExSignEnabled") = False Then Throw New Exception("Mailbox Signature Licenses (MSLs) is not active, please check TalriRel Licenses.")

            '' Check Feature's license is expired or not
            If Session("ExSignExp") = True Then Throw New Exception("Mailbox Signature Licenses (MSLs) license expired, please check TalriRel Licenses.")

            '' Get License Information
            If Session("ExSignL") <> "0" Then
                ' The limit allows a 10% margin with floating division: 50 licences give MaxL 55,
                ' so 54 used passes and 55 throws, while 7 give 7.7, so 7 passes and 8 throws; a
                ' value of "0" skips this check.
                Dim _AvailableSML As Integer = CInt(Session("ExSignL"))
                Dim _OperatingMargin As Double = _AvailableSML * 10 / 100
                Dim MaxL As Double = _AvailableSML + _OperatingMargin
                Dim UsedL As Integer = LicenseV2.GetSignatureUseCount()

                If (MaxL - UsedL) <= 0 Then Throw New Exception("Mailbox Signature Licenses (MSLs) limit over used, please check TalriRel Licenses.")
            End If

            clientIP = Helper.GetClientIP()
            If clientIP = "" Then Throw New Exception("Client IP is blank.")

            '' Fetch Client's server secured information
            Dim dtCred As DataTable = Exchange2007.Standalone.GetSignatureSettings(clientIP)

            '' Decode the base64 encoded EmailInfo
            EmailInfo = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(EmailInfo))

            '' Decrypt EmailInfo if credentials found
            For Each r As DataRow In dtCred.Rows
                ' The first row whose key decrypts the payload and whose credentials decrypt wins;
                ' any exception clears secureKey so the loop tries the next row, and EmailInfo is
                ' replaced only after every step succeeds.
                Try
                    groupId = r("ServerGroupId")
                    secureKey = Utility.Decrypt(r("SecureKey"))
                    Dim decryptedInfo As String = Crypto.Decrypt(EmailInfo, secureKey)

                    '' Collect necessary rights for mailbox signature mode
                    ExTUsername = Utility.Decrypt(r("ServiceLogin")).ToLower
                    ExTPassword = Utility.Decrypt(r("ServicePassword"))

                    '' Most probably will have no service login
                    If ExTUsername = "" Then
                        ' Falls back to the AD login and password when no service login is stored.
                        ExTUsername = Utility.Decrypt(r("ADLogin")).ToLower
                        ExTPassword = Utility.Decrypt(r("ADPassword"))
                    End If

                    ExTUsername = r("DomainNetBIOSName") & "\" & ExTUsername
                    EmailInfo = decryptedInfo

                Catch
                    secureKey = ""
                End Try
                If secureKey <> "" Then Exit For
            Next

            If secureKey = "" Then Throw New Exception("No record found against IP: " & clientIP & ", unable to decode EmailInfo.")

            Try
                ' bodyFormat and sender are required, since a missing property gives Nothing and
                ' ToString fails, which is rethrown with details; domains is optional and stays
                ' empty when absent.
                Dim jsonObj As JObject = JObject.Parse(EmailInfo)
                bodyFormat = jsonObj("bodyFormat").ToString()
                sender = jsonObj("sender").ToString()
                Try
                    domains = jsonObj("domains").ToString()
                Catch

                End Try
            Catch ex As Exception
                Throw New Exception("Error in parsing EmailInfo: " & EmailInfo & " " & Utility.GetErrorDetails(ex))
            End Try
        Catch ex As Exception
            Utility.LogEvent(LogFileName, Nothing, Nothing, "GetSignature", Nothing, Nothing, Utility.GetErrorDetails(ex), True)
            Return ""
        End Try

        '' Get Sender Signature
        Dim Signature As String = ""
        Dim isSignatureExist As Boolean = True
        Try

            Signature = Exchange2007.Standalone.GetSignatureForSender(sender, bodyFormat, groupId, domains, isSignatureExist)
            ' The %%ServerIP%% token in the signature is replaced with the caller's IP.
            Signature = Signature.Replace("%%ServerIP%%", clientIP)
        Catch ex As Exception
            Utility.LogEvent(LogFileName, Nothing, Nothing, "GetSignature for Sender: " & sender, Nothing, Nothing, Utility.GetErrorDetails(ex), True)
            Return ""
        End Try

        '' Encrypt Information to be sent
        '' Act it like a new client side forward

        If Signature <> "" Then

            ' Username and password are each encrypted with their own fixed key, then the whole
            ' JSON reply is encrypted with the server's secureKey and base64 encoded from UTF-8
            ' bytes, matching the form in which the request arrived.
            Dim x = New With {.Signature = Signature, .UpdateSentItem = isSignatureExist, .User = Crypto.Encrypt(ExTUsername, "USERNAME_KEY_PLACEHOLDER_32CHARS"), .Password = Crypto.Encrypt(ExTPassword, "PASSWORD_KEY_PLACEHOLDER_32CHARS")}
            Dim strFinalOutBound As String = Newtonsoft.Json.Linq.JObject.FromObject(x).ToString()

            '' Encrypt again Sender's key and convert them to base64encoded string before sending back
            Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Crypto.Encrypt(strFinalOutBound, secureKey)))
        Else
            ' An empty signature is returned as a plain empty string, the same value the error
            ' paths return.
            Return Signature
        End If

    End Function

End Class
