Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Web.Services.WebService
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports Utility = RendaVik.TalriRel.Utility.Utility
Imports RendaVik.TalriRel.BusinessObjects.ADSyncService
Imports RendaVik.TalriRel.BusinessObjects, RendaVik.TalriRel.Utility.Extensions

Namespace ADSync
''' <summary>
''' SOAP web service used by the directory sync client. Every method except GetControlPanelVersion
''' requires the ADSyncAuthHeader and calls Validate, which authenticates the caller and fills the
''' customer and company ids on that header. Only then are those ids passed to ADSyncHandler or
''' ActiveDirectory.
''' </summary>
<ScriptService()> _
<WebService(Namespace:="http://webservices.example/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ADSyncSvc
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' The SOAP runtime fills this from the request header for methods marked
    ''' SoapHeader("AuthHeader"). It stays Nothing when the client sends no header, which every
    ''' method checks before calling Validate.
    ''' </summary>
    Public AuthHeader As ADSyncAuthHeader

    Sub New()
    End Sub

    <SoapHeader("AuthHeader")> _
    <WebMethod(EnableSession:=True, Description:="Web Method to upload user account data")> _
    Public Sub SyncUsers(ByVal userlist() As UserAccountData, ByVal OUInternalName As String)
        OUInternalName = Utility.Sanitize(OUInternalName)
        Dim adSyncer As ADSyncHandler
        ' Validate must run before the AuthHeader ids are read below, because it is what sets
        ' CustomerId, CompanyId and CustomerName. A False result and a missing header both end in
        ' the same generic exception.
        If Not AuthHeader Is Nothing AndAlso Validate() Then
            adSyncer = New ADSyncHandler()
            ' The array is copied into a new list, so a Nothing userlist makes the List
            ' constructor throw ArgumentNullException.
            adSyncer.UploadSyncData(Of UserAccountData)(New List(Of UserAccountData)(userlist), AuthHeader.CustomerId, AuthHeader.CompanyId, AuthHeader.CustomerName, OUInternalName)
        Else
            Throw New Exception("Client authentication failed.")
        End If
    End Sub

    <SoapHeader("AuthHeader")> _
    <WebMethod(EnableSession:=True, Description:="Web Method to upload group accounts data")> _
    Public Sub SyncGroups(ByVal groupsList() As GroupAccountData, ByVal OUInternalName As String)
        OUInternalName = Utility.Sanitize(OUInternalName)
        ' SanitizeObj returns Object, so its result is cast back to the array type before the list
        ' is built from it.
        groupsList = CType(Utility.SanitizeObj(groupsList), GroupAccountData())
        Dim adSyncer As ADSyncHandler
        If Not AuthHeader Is Nothing AndAlso Validate() Then
            adSyncer = New ADSyncHandler()
            adSyncer.UploadSyncData(Of GroupAccountData)(New List(Of GroupAccountData)(groupsList), AuthHeader.CustomerId, AuthHeader.CompanyId, AuthHeader.CustomerName, OUInternalName)
        Else
            Throw New Exception("Client authentication failed.")
        End If
    End Sub

    <SoapHeader("AuthHeader")>
    <WebMethod(EnableSession:=True, Description:="Web Method to return previously new created user cn to update in on-premises AD")>
    Public Function GetHostedUserCanonicalName(ByVal OnPremisesUserSID As String, ByVal CloudOUInternalName As String) As String
        OnPremisesUserSID = Utility.Sanitize(OnPremisesUserSID)
        CloudOUInternalName = Utility.Sanitize(CloudOUInternalName)

        Dim cn As String = String.Empty
        Dim sdr As Data.SqlClient.SqlDataReader = Nothing

        If Not AuthHeader Is Nothing AndAlso Validate() Then

            If Not String.IsNullOrEmpty(OnPremisesUserSID.Trim()) Then
                ' Any failure in this block is swallowed and the method returns an empty string;
                ' examples are no matching row, a Nothing column value or a URL without CN=.
                Try
                    sdr = ActiveDirectory.GetADUserByOnPremisesUserSID(OnPremisesUserSID, CloudOUInternalName)
                    sdr.Read()
                    Dim UserLDAPURL As String = CStr(sdr("UserLDAPURL"))
                    cn = UserLDAPURL.Split(",")(0).Substring(UserLDAPURL.IndexOf("CN="))
                Catch
                Finally
                    ' The reader is closed here whether or not the lookup succeeded, because the
                    ' empty Catch hides errors that would otherwise leave it open.
                    If Not sdr Is Nothing Then
                        If Not sdr.IsClosed Then sdr.Close()
                    End If
                End Try
            End If
        Else
            Throw New Exception("Client authentication failed.")
        End If
        Return cn
    End Function

    <SoapHeader("AuthHeader")>
    <WebMethod(EnableSession:=True, Description:="Web method to set OnPremisesUserSID for given Organization and list of user sids on host")>
    Public Sub SetOnPremisesUserSIDs(ByVal OUInternalName As String, ByVal OnPremisesUserSIDs() As String, ByVal ClientOUName As String)
        OUInternalName = Utility.Sanitize(OUInternalName)
        ClientOUName = Utility.Sanitize(ClientOUName)

        ' Each SID is sanitized in place in the received array; a Nothing array is passed on to
        ' ActiveDirectory unchanged.
        If Not OnPremisesUserSIDs Is Nothing Then
            For i As Integer = 0 To OnPremisesUserSIDs.Length - 1
                OnPremisesUserSIDs(i) = Utility.Sanitize(OnPremisesUserSIDs(i))
            Next
        End If

        If Not AuthHeader Is Nothing AndAlso Validate() Then
            ActiveDirectory.SetOnPremisesUserSIDs(OUInternalName, OnPremisesUserSIDs, ClientOUName)
        Else
            Throw New Exception("Client authentication failed.")
        End If
    End Sub


    <SoapHeader("AuthHeader")> _
    <WebMethod(EnableSession:=True, Description:="Web Method to Get OU listing of Customer")> _
    Public Function GetHostedUsers(ByVal OUInternalName As String) As HostedADUser()
        Dim hostedOU As ADSyncHandler
        OUInternalName = Utility.Sanitize(OUInternalName)
        Dim hostedUsers As List(Of HostedADUser)
        ' The Else branch always throws, so hostedUsers is assigned whenever ToArray runs.
        If Not AuthHeader Is Nothing AndAlso Validate() Then
            hostedOU = New ADSyncHandler()
            hostedUsers = hostedOU.GetHostedUsers(OUInternalName, AuthHeader.CustomerId)
        Else
            Throw New Exception("Client authentication failed.")
        End If
        Return hostedUsers.ToArray()
    End Function


    <SoapHeader("AuthHeader")> _
    <WebMethod(EnableSession:=True, Description:="Web Method to Get OU listing of Customer")> _
    Public Function GetHostedOrganizations() As HostedADOrganization()
        Dim hostedOrg As ADSyncHandler
        Dim hostedOrgs As List(Of HostedADOrganization)
        If Not AuthHeader Is Nothing AndAlso Validate() Then
            hostedOrg = New ADSyncHandler()
            hostedOrgs = hostedOrg.GetHostedOrganizations(AuthHeader.CustomerId)
        Else
            Throw New Exception("Client authentication failed.")
        End If
        Return hostedOrgs.ToArray()
    End Function

    <SoapHeader("AuthHeader")> _
    <WebMethod(EnableSession:=True, Description:="Web Method to get Server Control Panel Version")> _
 Public Function GetControlPanelVersion() As String
        ' No header check or Validate call is made here, so any caller gets the build string.
        Return Utility.CoreBuild()
    End Function

    ''' <summary>
    ''' Runs the full Validate, then issues a new GUID token only when the caller passed none. The
    ''' token is cached against the header's UserName as received, which is still the encrypted
    ''' form, and written back into both the ByRef argument and the header.
    ''' </summary>
    Private Overloads Function Validate(ByRef token As String) As Boolean
        Dim result As Boolean = False
        result = Validate()
        If String.IsNullOrEmpty(token) Then
            token = Guid.NewGuid().ToString()
            ' Uses sliding expiration: the entry lives 60 minutes past its last access, with no
            ' absolute limit. Cache.Add leaves an existing entry under the same key untouched.
            Web.HttpRuntime.Cache.Add(token, AuthHeader.UserName, Nothing, Web.Caching.Cache.NoAbsoluteExpiration, System.TimeSpan.FromMinutes(60), Web.Caching.CacheItemPriority.Normal, Nothing)
            AuthHeader.SetAuthenticationToken(token)
        End If
        Return result
    End Function


    <SoapHeader("AuthHeader")> _
    Private Overloads Function Validate() As Boolean
        Dim userLoginId As String
        Dim userPassword As String
        Dim sdr As Data.SqlClient.SqlDataReader = Nothing

        If Not AuthHeader Is Nothing AndAlso Not String.IsNullOrEmpty(AuthHeader.UserName) AndAlso Not String.IsNullOrEmpty(AuthHeader.UserPassword) AndAlso Not String.IsNullOrEmpty(AuthHeader.ClientVersion) Then
            ' The version check comes before any decryption or database lookup, so an incompatible
            ' client is refused with a message naming both versions even if its credentials are
            ' valid.
            If Not ActiveDirectory.ADSyncVersionCompatible(AuthHeader.ClientVersion, Utility.CoreBuild()) Then
                Throw New Exception("Sync utility version " + AuthHeader.ClientVersion + " is not compatible with Control Panel version " + Utility.CoreBuild())
            End If
            ' Both credentials arrive encrypted in the header and are decrypted with the same
            ' literal key.
            userLoginId = Crypto.Decrypt(AuthHeader.UserName, "HASH_SALT_PLACEHOLDER")
            userPassword = Crypto.Decrypt(AuthHeader.UserPassword, "HASH_SALT_PLACEHOLDER")
            Try
                Dim AuthAsADAccount As Integer = 0
                Using sdrTmp As Data.SqlClient.SqlDataReader = DBCore.SystemSettings.ValidateLoginAccount(userLoginId, False)
                    ' A nonzero AuthAsADAccount links the login to an Active Directory user
                    ' record; no row or a zero value keeps the plain database login path.
                    If sdrTmp.Read() Then AuthAsADAccount = CInt(sdrTmp("AuthAsADAccount"))
                    sdrTmp.Close()
                End Using

                If AuthAsADAccount > 0 Then
                    Try
                        Dim domainId As String
                        Dim password As String
                        Dim UPN As String
                        Dim sdrAD As Data.SqlClient.SqlDataReader
                        sdrAD = DBCore.ActiveDirectory.GetADUser(AuthAsADAccount)
                        Dim UserLDAPURL As String
                        Using sdrAD
                            sdrAD.Read()
                            UPN = CStr(sdrAD("UPName"))
                            UserLDAPURL = CStr(sdrAD("UserLDAPURL"))
                            domainId = CStr(sdrAD("ADDomainId"))
                            password = Utility.Decrypt(CStr(sdrAD("Password")))
                            sdrAD.Close()
                        End Using
                        ' Only a login id equal to the linked user's UPN, ignoring case, is
                        ' checked against Active Directory; any other id falls back to the
                        ' database password check.
                        If Not UPN.Equals(userLoginId, StringComparison.OrdinalIgnoreCase) Then
                            sdr = DBCore.SystemSettings.Authenticate(userLoginId, userPassword)
                        Else
                            Dim o1 As New DBCore.Exchange2007.Standalone.ADDomain(domainId)
                            Dim u As RemoteServer.ActiveDirectory.DirectoryObject = Nothing
                            Dim pwdExpired As Boolean = False
                            Try
                                ' Errors from the directory bind are swallowed so that they
                                ' surface as the invalid-credentials exception below.
                                u = DBCore.ActiveDirectory.AuthenticateADUser(domainId, o1.DomainNETBIOS, userLoginId.ToLower.Trim, userPassword, UserLDAPURL)
                            Catch
                            End Try
                            If u IsNot Nothing Then
                                Dim UserProperties As Hashtable = DBCore.ActiveDirectory.GetADUserProperties(o1.ADDomainId, UserLDAPURL)
                                If UserProperties IsNot Nothing AndAlso UserProperties.ContainsKey("MustChangePassword") AndAlso UserProperties("MustChangePassword") = True Then
                                    pwdExpired = True
                                End If
                            End If
                            If u IsNot Nothing Then
                                If u.IsEnabled AndAlso Not pwdExpired Then
                                    ' Active Directory has already checked the password, so only
                                    ' the account row is loaded here, without another password
                                    ' check.
                                    sdr = DBCore.SystemSettings.ValidateLoginAccount(userLoginId.ToLower.Trim, False)
                                Else
                                    ' An expired password is reported ahead of a disabled account
                                    ' when both apply.
                                    If (pwdExpired) Then
                                        Throw New Exception("Linked AD account password is expired, please change password and try again.")
                                    End If
                                    Throw New Exception("Linked AD account is disabled.")
                                End If
                            Else
                                Throw New Exception(String.Format("Invalid credentials or Linked AD Account {0} not found.", userLoginId))
                            End If
                        End If
                    Catch ex As Exception
                        ' Every exception from the linked-account path, including the three thrown
                        ' above, is rethrown with the resource text prefixed to its message.
                        Throw New Exception(Resources.Content.strErrorInValidatingAcc + " " + ex.Message)
                    End Try
                Else
                    sdr = DBCore.SystemSettings.Authenticate(userLoginId, userPassword)
                End If
                ' The reader's columns tell which kind of login matched: an EmployeeID column
                ' means a company employee, and a CustomerID column means a customer.
                If Not sdr Is Nothing AndAlso sdr.HasRows Then

                    If sdr.HasColumn("EmployeeID") Then
                        sdr.Read()
                        ' An employee passes only as the default login, still employed and not
                        ' suspended. The header then carries the company's admin customer rather
                        ' than the employee; for example, first name Ann and last name Lee give
                        ' CustomerName Ann Lee.
                        If sdr("IsDefault") = "1" AndAlso sdr("IsStillEmployee") = "1" AndAlso sdr("IsSuspend") = "0" Then
                            Dim cId As String = DBCore.SystemSettings.GetCompanyAdminCustomerId(CStr(sdr("CompanyId")))
                            ' Closed before sdr is reassigned, because the Finally block only
                            ' closes whichever reader sdr holds last.
                            sdr.Close()
                            'Loading Employee Admin Customer Account
                            sdr = DBCore.Clients.GetCustomerByCustomerId(cId)
                            sdr.Read()
                            AuthHeader.SetCustomerInfo(CInt(sdr("CustomerId")), sdr("FirstName") & " " & sdr("LastName"))
                            AuthHeader.SetCompanyInfo(CInt(sdr("CompanyId")))
                            AuthHeader.CPVersion = Utility.CoreBuild()

                            Return True
                        End If
                    ElseIf sdr.HasColumn("CustomerID") Then
                        sdr.Read()
                        ' The IsSuspend value is converted to Boolean, so only a false value lets
                        ' the customer through.
                        If Not sdr("IsSuspend") Then
                            AuthHeader.SetCustomerInfo(CInt(sdr("CustomerId")), sdr("FirstName") & " " & sdr("LastName"))
                            AuthHeader.SetCompanyInfo(CInt(sdr("CompanyId")))
                            AuthHeader.CPVersion = Utility.CoreBuild()

                            Return True
                        End If
                    End If
                End If
            Catch
                Throw
            Finally
                If Not sdr Is Nothing AndAlso Not sdr.IsClosed Then sdr.Close()
                sdr = Nothing
            End Try
        End If
        Return False
    End Function


End Class
End Namespace
