Imports Microsoft.VisualBasic
Imports System.Web.Services.Protocols

Namespace ADSync
''' <summary>
''' Carries the caller's credentials and client version in a SOAP header. After a successful login
''' in ADSyncSvc, it also carries the customer, company and server version that the service fills in
''' for the rest of the request.
''' </summary>
<Serializable()> _
Public Class ADSyncAuthHeader
    Inherits SoapHeader

    Private m_UserName As String
    Private m_UserPassword As String
    Private m_AuthenticationToken As String
    ''' <summary>
    ''' m_CompanyId, m_CustomerId and m_CustomerName are written only by the constructor and by
    ''' SetCompanyInfo and SetCustomerInfo, which ADSyncSvc.Validate calls after looking up the
    ''' account.
    ''' </summary>
    Private m_CompanyId As Integer
    Private m_CustomerId As Integer
    Private m_CompanyName As String
    Private m_CustomerName As String
    Private m_ClientVersion As String
    Private m_CPVersion As String

    ''' <summary>
    ''' ADSyncSvc.Validate sets this to the server's build string on a successful login; the
    ''' client's own version travels in ClientVersion.
    ''' </summary>
    Public Property CPVersion() As String
        Get
            Return m_CPVersion
        End Get
        Set(ByVal value As String)
            m_CPVersion = value
        End Set
    End Property


    Public Property ClientVersion() As String
        Get
            Return m_ClientVersion
        End Get
        Set(ByVal value As String)
            m_ClientVersion = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = value
        End Set
    End Property

    Public Property UserPassword() As String
        Get
            Return m_UserPassword
        End Get
        Set(ByVal value As String)
            m_UserPassword = value
        End Set
    End Property
   
    ''' <summary>
    ''' m_AuthenticationToken is written only by the constructor and SetAuthenticationToken.
    ''' </summary>
    Public Property AuthenticationToken() As String
        Get
            Return m_AuthenticationToken
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property CompanyId() As Integer
        Get
            Return m_CompanyId
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public Property CustomerId() As Integer
        Get
            Return m_CustomerId
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return m_CustomerName
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Every string starts empty and both ids start at zero, so no field is Nothing before
    ''' deserialization fills it. ADSyncSvc.Validate treats an empty UserName, UserPassword or
    ''' ClientVersion as a failed login.
    ''' </summary>
    Public Sub New()
        Me.m_AuthenticationToken = String.Empty
        Me.m_CompanyId = 0
        Me.m_CompanyName = String.Empty
        Me.m_CustomerId = 0
        Me.m_CustomerName = String.Empty
        Me.m_UserName = String.Empty
        Me.m_UserPassword = String.Empty
        Me.m_ClientVersion = String.Empty
        Me.m_CPVersion = String.Empty
    End Sub

    Public Sub SetCompanyInfo(ByVal CompanyId As Integer)
        Me.m_CompanyId = CompanyId
    End Sub

    Public Sub SetCustomerInfo(ByVal CustomerId As Integer, ByVal CustomerName As String)
        Me.m_CustomerId = CustomerId
        Me.m_CustomerName = CustomerName
    End Sub

    Public Sub SetAuthenticationToken(ByVal token As String)
        m_AuthenticationToken = token
    End Sub


End Class
End Namespace
