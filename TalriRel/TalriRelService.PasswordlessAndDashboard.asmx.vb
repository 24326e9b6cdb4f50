Option Strict Off
Option Explicit On
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Collections.Generic
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.FIDO2.Models
Imports RendaVik.O365.DataModels.Entities.CSP.Input
Imports RendaVik.O365.DataModels.Entities.CSP.Output


Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Script-callable endpoints returning JSON: lead creation from a signup form, a FIDO2
    ''' passwordless registration and login flow, localized message strings for that flow, a remote
    ''' update check, and two dashboard statistics wrappers. Lead creation takes its API credentials
    ''' as parameters, loads them into MPHeader and then calls Validate(). The FIDO2 methods forward
    ''' requests to the service at SystemSettings.PasswordlessAuthAppUrl and keep the state that
    ''' links each pair of steps in the session. makeCredentialOptions must run before
    ''' makeCredential, and assertionOptions before makeAssertion, in the same session. Most
    ''' failures come back as JSON with Status "error" rather than as exceptions.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web method to create Teams Signup Lead.")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function CreateTeamsSignupLead(ByVal FirstName As String, ByVal LastName As String, ByVal Email As String, ByVal PhoneNumber As String, ByVal CompanyName As String,
                        ByVal Address1 As String, ByVal Address2 As String, ByVal City As String, ByVal Zip As String, ByVal Website As String,
                        ByVal VAT As String, ByVal ChamberOfCommerce As String, ByVal IPCountry As String, ByVal Source As String,
                        ByVal ServiceUserName As String, ByVal ServicePassword As String) As ResponseArguments

        ' Every input is sanitized before use. The service password uses SanitizeHtml, as
        ' passwords do elsewhere in this class.
        FirstName = RendaVik.TalriRel.Utility.Utility.Sanitize(FirstName)
        LastName = RendaVik.TalriRel.Utility.Utility.Sanitize(LastName)
        Email = RendaVik.TalriRel.Utility.Utility.Sanitize(Email)
        PhoneNumber = RendaVik.TalriRel.Utility.Utility.Sanitize(PhoneNumber)
        CompanyName = RendaVik.TalriRel.Utility.Utility.Sanitize(CompanyName)
        Address1 = RendaVik.TalriRel.Utility.Utility.Sanitize(Address1)
        Address2 = RendaVik.TalriRel.Utility.Utility.Sanitize(Address2)
        City = RendaVik.TalriRel.Utility.Utility.Sanitize(City)
        Zip = RendaVik.TalriRel.Utility.Utility.Sanitize(Zip)
        Website = RendaVik.TalriRel.Utility.Utility.Sanitize(Website)
        VAT = RendaVik.TalriRel.Utility.Utility.Sanitize(VAT)
        ChamberOfCommerce = RendaVik.TalriRel.Utility.Utility.Sanitize(ChamberOfCommerce)
        IPCountry = RendaVik.TalriRel.Utility.Utility.Sanitize(IPCountry)
        Source = RendaVik.TalriRel.Utility.Utility.Sanitize(Source)
        ServiceUserName = RendaVik.TalriRel.Utility.Utility.Sanitize(ServiceUserName)
        ServicePassword = RendaVik.TalriRel.Utility.Utility.SanitizeHtml(ServicePassword)

        ' With no SOAP header on this call, the credentials are wrapped in a header object and
        ' assigned to MPHeader before Validate() runs. MPHeader.CompanyId is then read for the
        ' lead.
        Dim MPAuthHeader As New MPAuthenticationHeader
        MPAuthHeader.UserName = ServiceUserName
        MPAuthHeader.UserPassword = ServicePassword
        MPHeader = MPAuthHeader

        If Validate() Then
            ' The response starts as success and is replaced only by the Catch below.
            Dim response As New ResponseArguments("Create Teams Signup Lead", BusinessObjects.Constants.ResponseCodes.Success, "Teams Signup Lead created successfully.", True)
            Dim Lead As New BusinessObjects.Sales.Lead

            Dim LeadDescription As String
            Try
                ' Underscores in Source become spaces in the lead subject.
                Lead.LeadSubject = Source.Replace("_", " ")
                Lead.CompanyId = MPHeader.CompanyId
                Lead.LeadFirstName = FirstName
                Lead.LeadLastName = LastName
                Lead.LeadEmail = Email
                Lead.LeadMobilePhone = PhoneNumber
                Lead.LeadCompanyName = CompanyName
                Lead.LeadAddress1 = Address1
                Lead.LeadAddress2 = Address2
                Lead.LeadCity = City
                Lead.LeadZIPPostalCode = Zip
                Lead.LeadWebsite = Website
                ' The description has three lines joined by vbLf. For example, IPCountry "DE", VAT
                ' "X1" and ChamberOfCommerce "Y2" give "IP: DE", "VAT: X1" and "Chamber Of
                ' Commerce: Y2".
                LeadDescription = "IP: " + IPCountry + vbLf
                LeadDescription = LeadDescription + "VAT: " + VAT + vbLf
                LeadDescription = LeadDescription + "Chamber Of Commerce: " + ChamberOfCommerce
                Lead.LeadDescription = LeadDescription
                ' 0 stays as the type id when no lead type matches Source below.
                Lead.LeadTypeId = 0

                Dim objLeadType As New BusinessObjects.Sales.LeadType
                Dim objLeadTypeList As List(Of BusinessObjects.Sales.LeadType)
                objLeadTypeList = objLeadType.GetAllLeadType()

                ' Each type name is compared, ignoring case, with Source as given and with
                ' underscores as spaces, so Source "Teams_Signup" matches a type named "teams
                ' signup". The loop does not stop at a match, so the last matching type wins.
                For Each stage As BusinessObjects.Sales.LeadType In objLeadTypeList
                    If stage.LeadTypeName.ToLower = Source.ToLower Or stage.LeadTypeName.ToLower = Source.Replace("_", " ").ToLower Then
                        Lead.LeadTypeId = stage.LeadTypeId
                    End If
                Next

                ' The saved lead is reloaded by id, so the email is built from stored values,
                ' including LeadDateCreated.
                Dim LeadId As Integer = Lead.SaveLead(Lead)
                Dim objLead As New BusinessObjects.Sales.Lead
                objLead = objLead.GetLead(LeadId)
                ' Trimming the trailing slash from the base URL prevents a double slash before the
                ' page path.
                Dim LeadDetailUrl As String = RendaVik.TalriRel.Utility.Utility.GetBaseURLForAppStart.TrimEnd("/") + "/Sales/LeadDetail.aspx?ID=" & LeadId


                ' SendLeadEmail runs through the delegate's BeginInvoke, so the method returns
                ' without waiting for the mail. Failures inside SendLeadEmail do not change the
                ' response.
                Dim proc As LeadEmailHandler = New LeadEmailHandler(AddressOf SendLeadEmail)

                proc.BeginInvoke(objLead.LeadDateCreated, objLead.LeadSubject, objLead.LeadDescription, LeadDetailUrl, objLead.LeadFirstName, objLead.LeadLastName, objLead.LeadEmail, objLead.LeadMobilePhone, objLead.LeadCompanyName, objLead.LeadAddress1, objLead.LeadAddress2, objLead.LeadCity, objLead.LeadZIPPostalCode, objLead.LeadWebsite, VAT, ChamberOfCommerce, IPCountry, Nothing, Nothing)



                ' This audit write has no Try of its own, so a failure here goes to the Catch
                ' below and turns the response into an error even though the lead was saved.
                Dim Message As String = "Lead Added Successfully. Parameters: LeadFirstName=" + Lead.LeadFirstName + ", LeadLastName=" + Lead.LeadLastName + " LeadEmail=" + Lead.LeadEmail
                Dim MessageDetail As String = "Lead Added successfully. Parameters: LeadFirstName=" + Lead.LeadFirstName + ", LeadLastName=" + Lead.LeadLastName + " LeadEmail=" + Lead.LeadEmail
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lead, RendaVik.TalriRel.Utility.Constants.EventItem.Lead_Add, Message, MessageDetail, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception
                ' Any failure while building, saving or mailing the lead is returned as
                ' CustomExceptionError with the raw exception message.
                response = New ResponseArguments("Create Lead", BusinessObjects.Constants.ResponseCodes.CustomExceptionError, ex.Message, False)
                Dim Message As String = "Lead Add failed. Parameters: LeadFirstName=" + Lead.LeadFirstName + ", LeadLastName=" + Lead.LeadLastName + " LeadEmail=" + Lead.LeadEmail
                Dim MessageDetail As String = "Lead Add failed. Parameters: LeadFirstName=" + Lead.LeadFirstName + ", LeadLastName=" + Lead.LeadLastName + " LeadEmail=" + Lead.LeadEmail + " " + ex.Message
                SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lead, RendaVik.TalriRel.Utility.Constants.EventItem.Lead_Add, Message, MessageDetail, RendaVik.TalriRel.Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            End Try

            Return response
        End If


        ' Reached only when Validate() fails, because the success branch returns.
        Try
            Dim Message As String = "Lead add failed. Reason=" + BusinessObjects.Constants.ResponseCodes.Invalid.ToString + " Invalid API credentials or client IP or API status is disabled."
            Dim MessageDetail As String = "Lead add failed. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.Invalid.ToString + " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, RendaVik.TalriRel.Utility.Constants.EventGroup.Lead, RendaVik.TalriRel.Utility.Constants.EventItem.Lead_Add, Message, MessageDetail, RendaVik.TalriRel.Utility.Constants.ResponseType.Error, AuditAccount, Nothing)
        Catch ex As Exception

        End Try
        ' Failed authentication is returned as a response with the Invalid code, not thrown.
        Return New ResponseArguments("Create Lead", BusinessObjects.Constants.ResponseCodes.Invalid, BusinessObjects.Constants.ResponseCodes.Invalid.ToString + ", Invalid API credentials or client IP or API status is disabled.", False)
    End Function


    ''' <summary>
    ''' Registration step one. It decrypts the account and user values, asks the passwordless
    ''' service for credential creation options, and stores the raw reply in the session for
    ''' MakeCredential.
    ''' </summary>
    <WebMethod(EnableSession:=True, MessageName:="makeCredentialOptions")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function MakeCredentialOptions(userName As String, displayName As String, attType As String, authType As String, userVerification As String, residentKey As String, accountType As String, accountId As String) As String
        Try
            ' Only these four arguments arrive encrypted; the others are forwarded as given. A
            ' decryption failure lands in the Catch and comes back as error JSON.
            accountType = RendaVik.TalriRel.Utility.Utility.Decrypt(accountType)
            accountId = RendaVik.TalriRel.Utility.Utility.Decrypt(accountId)
            userName = RendaVik.TalriRel.Utility.Utility.Decrypt(userName)
            displayName = RendaVik.TalriRel.Utility.Utility.Decrypt(displayName)

            ' The host of the current request is sent as the relying-party id, the value that ties
            ' FIDO2 credentials to a domain.
            Dim rp As String = HttpContext.Current.Request.Url.Host
            ' Every value is URL-encoded into the query string, and the POST below sends an empty
            ' body.
            Dim RP_ServiceUrl = $"{SystemSettings.PasswordlessAuthAppUrl}/makeCredentialOptions?username={HttpUtility.UrlEncode(userName)}&displayName={HttpUtility.UrlEncode(displayName)}&attType={HttpUtility.UrlEncode(attType)}&authType={HttpUtility.UrlEncode(authType)}&residentKey={HttpUtility.UrlEncode(residentKey)}&userVerification={HttpUtility.UrlEncode(userVerification)}&accountType={HttpUtility.UrlEncode(accountType)}&accountId={HttpUtility.UrlEncode(accountId.ToString)}&rp={HttpUtility.UrlEncode(rp)}"

            Dim error_RP As CSPRequestError
            ' error_RP is filled by the helper. Only a non-empty Code counts as an error;
            ' otherwise the reply is treated as valid options.
            Dim result = RestRequestHelper.ProcessRestRequest(RP_ServiceUrl, "POST", String.Empty, New Dictionary(Of String, String), error_RP)
            If error_RP IsNot Nothing AndAlso Not String.IsNullOrEmpty(error_RP.Code) Then
                Dim emptyError = New RendaVik.FIDO2.Models.CredentialCreateOptions()
                emptyError.Status = "error"
                emptyError.ErrorMessage = $"{error_RP.Code}: {error_RP.Description}"
                Return JsonConvert.SerializeObject(emptyError)
            Else
                ' The options are stored before returning because MakeCredential reads them back
                ' from this session key.
                HttpContext.Current.Session("fido2.make.attestationOptions") = result
                Return result
            End If

        Catch e As Exception
            ' Exceptions are returned as a CredentialCreateOptions with Status "error", the same
            ' shape as a service error, so the client handles a single error shape.
            Dim emptyResult = New RendaVik.FIDO2.Models.CredentialCreateOptions()
            emptyResult.Status = "error"
            emptyResult.ErrorMessage = e.FormatException
            Return JsonConvert.SerializeObject(emptyResult)
        End Try
    End Function

    ''' <summary>
    ''' The positional True enables session state, which is needed to read the options stored by
    ''' MakeCredentialOptions.
    ''' </summary>
    <WebMethod(True, MessageName:="makeCredential")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function MakeCredential(attestationResponse As RendaVik.FIDO2.Models.AuthenticatorAttestationRawResponse) As String
        Try
            ' This throws when MakeCredentialOptions has not run in this session, because the
            ' session value is Nothing. The Catch then returns error JSON.
            Dim authOpts = HttpContext.Current.Session("fido2.make.attestationOptions").ToString
            Dim rp As String = HttpContext.Current.Request.Url.Host
            ' The verification request bundles the browser's attestation, the stored options,
            ' browser information and the relying-party host into one JSON body.
            Dim jsonContent As New JObject
            jsonContent("attestationResponse") = JObject.FromObject(attestationResponse)
            jsonContent("options") = JObject.Parse(authOpts)
            jsonContent("browserInfo") = Helper.GetBrowserInfo
            jsonContent("rp") = rp

            Dim RequestHeaders = New Dictionary(Of String, String)
            RequestHeaders.Add("Content-Type", "application/json; charset=utf-8")
            RequestHeaders.Add("Accept", "application/json; charset=utf-8")

            Dim RP_ServiceUrl = $"{SystemSettings.PasswordlessAuthAppUrl()}/makeCredential"

            Dim error_RP As CSPRequestError = Nothing
            Dim result = RestRequestHelper.ProcessRestRequest(RP_ServiceUrl, "POST", jsonContent.ToString, RequestHeaders, error_RP)
            If error_RP IsNot Nothing AndAlso Not String.IsNullOrEmpty(error_RP.Code) Then
                ' Service errors are wrapped in a CredentialMakeResult with Status "error" and no
                ' credential.
                Return JsonConvert.SerializeObject(New RendaVik.FIDO2.Models.CredentialMakeResult("error", $"{error_RP.Code}: {error_RP.Description}", Nothing))
            Else
                ' MakeAssertion later writes a successful login result under this same key.
                HttpContext.Current.Session("fido2.credentialresult") = result
                Return result
            End If

        Catch e As Exception
            Return JsonConvert.SerializeObject(New RendaVik.FIDO2.Models.CredentialMakeResult("error", e.FormatException, Nothing))
        End Try
    End Function

    <WebMethod(True, MessageName:="assertionOptions")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function AssertionOptions(username As String, userVerification As String) As String
        Try
            ' Both keys are cleared first, so a failed call cannot leave an earlier user's name
            ' and options for MakeAssertion to use.
            HttpContext.Current.Session("fido2.assert.username") = Nothing
            HttpContext.Current.Session("fido2.assert.attestationOptions") = Nothing
            Dim rp As String = HttpContext.Current.Request.Url.Host
            Dim RP_ServiceUrl = $"{SystemSettings.PasswordlessAuthAppUrl}/assertionOptions?username={HttpUtility.UrlEncode(username)}&userVerification={HttpUtility.UrlEncode(userVerification)}&rp={HttpUtility.UrlEncode(rp)}"
            Dim error_RP As CSPRequestError
            Dim result = RestRequestHelper.ProcessRestRequest(RP_ServiceUrl, "POST", String.Empty, New Dictionary(Of String, String), error_RP)
            If error_RP IsNot Nothing AndAlso Not String.IsNullOrEmpty(error_RP.Code) Then
                Dim emptyError = New RendaVik.FIDO2.Models.AssertionOptions()
                emptyError.Status = "error"
                emptyError.ErrorMessage = $"{error_RP.Code}: {error_RP.Description}"
                Return JsonConvert.SerializeObject(emptyError)
            Else
                ' The username is stored only on success; MakeAssertion later encrypts it into the
                ' secLogin field.
                HttpContext.Current.Session("fido2.assert.username") = username
                HttpContext.Current.Session("fido2.assert.attestationOptions") = result
                Return result
            End If

        Catch e As Exception
            Dim emptyResult = New RendaVik.FIDO2.Models.AssertionOptions()
            emptyResult.Status = "error"
            emptyResult.ErrorMessage = e.FormatException
            Return JsonConvert.SerializeObject(emptyResult)
        End Try
    End Function

    <WebMethod(True, MessageName:="makeAssertion")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function MakeAssertion(clientResponse As RendaVik.FIDO2.Models.AuthenticatorAssertionRawResponse) As String
        Try
            Dim rp As String = HttpContext.Current.Request.Url.Host
            ' This needs AssertionOptions to have run in this session; otherwise ToString on
            ' Nothing throws and error JSON is returned.
            Dim jsonOptions = HttpContext.Current.Session("fido2.assert.attestationOptions").ToString
            Dim RP_ServiceUrl = $"{SystemSettings.PasswordlessAuthAppUrl()}/makeAssertion"

            Dim jsonContent As New JObject
            jsonContent("assertionResponse") = JObject.FromObject(clientResponse)
            jsonContent("options") = JObject.Parse(jsonOptions)
            jsonContent("rp") = rp

            Dim RequestHeaders = New Dictionary(Of String, String)
            RequestHeaders.Add("Content-Type", "application/json; charset=utf-8")
            RequestHeaders.Add("Accept", "application/json; charset=utf-8")

            Dim error_RP As CSPRequestError = Nothing
            Dim result = RestRequestHelper.ProcessRestRequest(RP_ServiceUrl, "POST", jsonContent.ToString, RequestHeaders, error_RP)
            If error_RP IsNot Nothing AndAlso Not String.IsNullOrEmpty(error_RP.Code) Then
                Dim errorResult As New RendaVik.FIDO2.Models.AssertionVerificationResult()
                errorResult.Status = "error"
                errorResult.ErrorMessage = $"{error_RP.Code}: {error_RP.Description}"
                Return JsonConvert.SerializeObject(errorResult)
            Else
                ' The reply is parsed only to read its Status; the original string is what gets
                ' extended and returned.
                Dim parsedResult = JsonConvert.DeserializeObject(Of RendaVik.FIDO2.Models.AssertionVerificationResult)(result)
                If parsedResult.Status <> "error" Then
                    HttpContext.Current.Session("fido2.credentialresult") = result

                    ' A 24-character token is kept in the session, and an encrypted copy goes back
                    ' to the client.
                    Dim loginToken = RendaVik.TalriRel.Utility.Utility.GetComplexPassword(24)
                    HttpContext.Current.Session("fido2.assert.logintoken") = loginToken

                    ' The JSON object is extended by string editing. For example, {"status":"ok"}
                    ' becomes {"status":"ok", "secLogin": "…", "secLoginToken": "…" } with both
                    ' values encrypted.
                    result = result.TrimEnd("}")
                    result += ", ""secLogin"": """ + RendaVik.TalriRel.Utility.Utility.Encrypt(HttpContext.Current.Session("fido2.assert.username")) + """ "
                    result += ", ""secLoginToken"": """ + RendaVik.TalriRel.Utility.Utility.Encrypt(loginToken) + """ "
                    result += "}"
                End If
                ' When the service reports Status "error", its reply is passed through unchanged
                ' and no token is issued.
                Return result
            End If

        Catch e As Exception
            Dim errorResult As New RendaVik.FIDO2.Models.AssertionVerificationResult()
            errorResult.Status = "error"
            errorResult.ErrorMessage = e.FormatException
            Return JsonConvert.SerializeObject(errorResult)
        End Try
    End Function

    ''' <summary>
    ''' Returns the FIDO2 client texts as one JSON object. GET is allowed, and the values follow the
    ''' session locale when one is set.
    ''' </summary>
    <WebMethod(True, MessageName:="getPasswordlessMessageConstants")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=True, XmlSerializeString:=False)>
    Public Function getPasswordlessMessageConstants() As String
        Dim jResponse As New JObject
        Try
            ' Session("Locale") must hold at least three "|"-separated parts: part 1 sets the
            ' culture and part 2 the UI culture. For example, "a|nl-NL|en-US" gives culture nl-NL
            ' and UI culture en-US.
            If Not Session("Locale") Is Nothing AndAlso Not String.IsNullOrEmpty(Session("Locale")) AndAlso Session("Locale").ToString.Contains("|") Then
                Dim parts = Session("Locale").ToString.Split("|")
                Dim UICulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(parts(2))
                Dim Culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(parts(1))
                System.Threading.Thread.CurrentThread.CurrentUICulture = UICulture
                System.Threading.Thread.CurrentThread.CurrentCulture = Culture
            End If
            ' The resource lookups below use the UI culture just applied to the thread.
            jResponse("serverRequestError") = Resources.Content.Fido2ServerRequestError
            jResponse("loggingIn") = Resources.Content.Fido2LoggingIn
            jResponse("pleaseWait") = Resources.Content.Fido2PleaseWait
            jResponse("credVerifyFailed") = Resources.Content.Fido2CredVerifyFailed
            jResponse("unknownError") = Resources.Content.Fido2UnknownError
            jResponse("registering") = Resources.Content.Fido2Registering
            jResponse("clientCredsCreateError") = Resources.Content.Fido2ClientCredsCreateError
            jResponse("registerSuccessTitle") = Resources.Content.Fido2RegisterSuccessTitle
            jResponse("registerSuccessText") = Resources.Content.Fido2RegisterSuccessText
            jResponse("loginSuccessTitle") = Resources.Content.Fido2LoginSuccessTitle
            jResponse("loginSuccessText") = Resources.Content.Fido2LoginSuccessText
        Catch
            ' Any exception, such as an unknown culture name or fewer than three locale parts,
            ' falls back to fixed English texts for every key.
            jResponse("serverRequestError") = "Request to server failed"
            jResponse("loggingIn") = "Logging In..."
            jResponse("pleaseWait") = "Please wait."
            jResponse("credVerifyFailed") = "Credential verification failed"
            jResponse("unknownError") = "Something wen\'t really wrong"
            jResponse("registering") = "Registering..."
            jResponse("clientCredsCreateError") = "Could not create credentials in browser. Probably because the username is already registered with your authenticator. Please change username or authenticator (biometric, pin or key)."
            jResponse("registerSuccessTitle") = "Registration Successful!"
            jResponse("registerSuccessText") = "You\'ve registered successfully."
            jResponse("loginSuccessTitle") = "Logged In!"
            jResponse("loginSuccessText") = "You\'ve logged in successfully!"
        End Try
        Return jResponse.ToString
    End Function

    <WebMethod(EnableSession:=True, MessageName:="isUpdateRequiredOnRemote")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Function isUpdateRequiredOnRemote(ip) As String
        Try
            Dim url As String = RendaVik.TalriRel.Utility.Utility.Decrypt(ip).Split("~")(0)
            Dim proxy As RendaVik.TalriRel.RemoteServer.Remoting = Common.ConnectToRemoteServer(url)
            Dim response As Boolean = proxy.IsUpdateRequiredOnRemote()
            ' The result is returned as JSON with Status "success" and a Boolean "required"; any
            ' failure returns Status "error" with the message.
            Return JsonConvert.SerializeObject(New With {.Status = "success", .required = response})
        Catch ex As Exception
            Return JsonConvert.SerializeObject(New With {.Status = "error", .ErrorMessage = ex.Message})
        End Try
    End Function

    ''' <summary>
    ''' Parses Session("Locale") the same way as getPasswordlessMessageConstants, but without its
    ''' guard, so a missing locale or one with fewer than three parts throws here.
    ''' </summary>
    Private Sub SetThreadCulture()
        Dim parts = Session("Locale").ToString.Split("|")
        Dim UICulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(parts(2))
        Dim Culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(parts(1))
        System.Threading.Thread.CurrentThread.CurrentUICulture = UICulture
        System.Threading.Thread.CurrentThread.CurrentCulture = Culture
    End Sub

    ''' <summary>
    ''' Returns Nothing when the session has no CustomerId; otherwise it returns the statistics from
    ''' GetStats, with False as its second argument.
    ''' </summary>
    <System.Web.Services.WebMethod(EnableSession:=True)>
    <System.Web.Script.Services.ScriptMethod(UseHttpGet:=True)>
    Public Function GetDashboardStats(ByVal CompanyId As String, ByVal CustomerId As String)
        Return InPageScriptMethodExecutor.Execute(Of Object)(Function()
                                                                 If Session("CustomerId") Is Nothing Then
                                                                     Return Nothing
                                                                 End If
                                                                 Return GetStats(CompanyId, False, CustomerId)
                                                             End Function)
    End Function

    ''' <summary>
    ''' Same session guard as GetDashboardStats, delegating to GetUsageReportStats.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(UseHttpGet:=True)>
    Public Function GetUsageReportStatsHelper(ByVal CompanyId As String, ByVal CustomerId As String)
        Return InPageScriptMethodExecutor.Execute(Of Object)(Function()
                                                                 If Session("CustomerId") Is Nothing Then
                                                                     Return Nothing
                                                                 End If
                                                                 Return GetUsageReportStats(CompanyId, CustomerId)
                                                             End Function)
    End Function

End Class
