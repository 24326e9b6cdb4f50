Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Services.Protocols
Imports RendaVik.TalriRel.DBCore

''' <summary>
''' The SOAP header every call of the API carries (TalriRelService.MPHeader): the API user's name and
''' password and, for the provider's API user, the reseller to act as. The JSON methods that take the
''' credentials as parameters build one from them.
''' Once the credentials are checked (TalriRelService.Validate or <see cref="Validate"/>) the header
''' also holds who the caller is: the company and the employee the API user stands for, and a token.
''' Those are set only by the service: they are read-only properties, which the SOAP serialiser
''' neither reads from nor writes into the message, so a caller cannot claim a company.
''' </summary>
Public Class MPAuthenticationHeader
    Inherits SoapHeader

#Region "Sent by the caller"
    ''' <summary>
    ''' The API user's login.
    ''' </summary>
    Public UserName As String

    ''' <summary>
    ''' The API user's password.
    ''' </summary>
    Public UserPassword As String

    ''' <summary>
    ''' For the provider's API user (company 1) only: the customer id of a reseller's account; the
    ''' call then acts as that reseller company and its administrator. 0 acts as the API user.
    ''' </summary>
    Public ImpersonateAsResellerId As Integer
#End Region

#Region "Set by the service"
    Private _companyId As Integer
    Private _employeeId As Integer
    Private _authenticationToken As String = String.Empty

    ''' <summary>
    ''' The company the call acts for (1 is the provider). 0 until the credentials are checked.
    ''' </summary>
    Public ReadOnly Property CompanyId As Integer
        Get
            Return _companyId
        End Get
    End Property

    ''' <summary>
    ''' The employee the call acts as: the API user, or the impersonated reseller's administrator.
    ''' </summary>
    Public ReadOnly Property EmployeeId As Integer
        Get
            Return _employeeId
        End Get
    End Property

    ''' <summary>
    ''' The token the Authenticate method issued for this call, or "" (the WHMCS log names each call
    ''' by it).
    ''' </summary>
    Public ReadOnly Property AuthenticationToken As String
        Get
            Return _authenticationToken
        End Get
    End Property

    Public Sub SetCompanyInfo(ByVal CompanyId As Integer)
        _companyId = CompanyId
    End Sub

    Public Sub SetEmployeeInfo(ByVal EmployeeId As Integer, ByVal EmployeeName As String)
        _employeeId = EmployeeId
    End Sub

    Public Sub SetAuthenticationToken(ByVal Token As String)
        _authenticationToken = If(Token, String.Empty)
    End Sub
#End Region

#Region "Validation"
    ''' <summary>
    ''' Checks the credentials against the API users (DBCore.SystemSettings.AuthenticateAPIRequest)
    ''' and stamps the header with the API user's company and employee; the provider's API user
    ''' asking to act as a reseller gets that reseller's company and administrator. When the API user
    ''' has an allow-list of client addresses, one of the request's client addresses
    ''' (Helper.GetClientIPsList) must be on it. False when the credentials are missing or wrong, the
    ''' address is not allowed, or the check fails.
    ''' </summary>
    Public Function Validate(ByVal Context As HttpContext) As Boolean
        If String.IsNullOrEmpty(UserName) OrElse String.IsNullOrEmpty(UserPassword) Then Return False
        Try
            Dim allowedIPs As String
            Using apiUser As SqlDataReader = SystemSettings.AuthenticateAPIRequest(UserName, UserPassword)
                If Not apiUser.Read() Then Return False
                SetCompanyInfo(CInt(apiUser("CompanyId")))
                SetEmployeeInfo(CInt(apiUser("EmployeeId")), apiUser("FirstName") & " " & apiUser("LastName"))
                allowedIPs = apiUser("APIAllowedIPs").ToString()
            End Using

            If CompanyId = 1 AndAlso ImpersonateAsResellerId <> 0 Then ActAsReseller()

            If allowedIPs.Trim().Trim(","c).Length = 0 Then Return True
            Dim clientIPs As List(Of String) = ClientAddresses(Context)
            For Each allowedIP As String In allowedIPs.Trim().Trim(","c).Split(","c)
                If clientIPs.Contains(allowedIP.Trim()) Then Return True
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Switches to the reseller company whose account ImpersonateAsResellerId is, and to that
    ''' company's administrator. An id that is no reseller account leaves the API user as it is.
    ''' </summary>
    Private Sub ActAsReseller()
        Dim ownerCompanyId As Integer = 0
        Using reseller As SqlDataReader = General.ReadRowById(Nothing, "HB_tblCustomers", "CustomerId", ImpersonateAsResellerId)
            If reseller.Read() Then ownerCompanyId = CInt(reseller("OwnerId"))
        End Using
        If ownerCompanyId = 0 OrElse ownerCompanyId = 1 Then Return
        Using admin As SqlDataReader = Clients.GetAdminEmployeeofCompany(ownerCompanyId)
            If Not admin.Read() Then Return
            SetCompanyInfo(ownerCompanyId)
            SetEmployeeInfo(CInt(admin("EmployeeID")), admin("FirstName") & " " & admin("LastName"))
        End Using
    End Sub

    ''' <summary>
    ''' The request's client addresses as Helper.GetClientIPsList gives them for the current request,
    ''' read for the given context.
    ''' </summary>
    Private Shared Function ClientAddresses(ByVal Context As HttpContext) As List(Of String)
        Dim current As HttpContext = HttpContext.Current
        Try
            HttpContext.Current = Context
            Return Helper.GetClientIPsList()
        Finally
            HttpContext.Current = current
        End Try
    End Function
#End Region

End Class
