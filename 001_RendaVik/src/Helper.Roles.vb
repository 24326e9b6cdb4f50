Imports System.Web
Imports RendaVik.TalriRel.DBCore

Partial Public Class Helper

#Region "     Who is signed in    "

    ''' <summary>
    ''' True when an end customer is signed in: start-up sets EmployeeId to "-1" for customers.
    ''' </summary>
    Public Shared Function IsLoggedInAsCustomer() As Boolean
        Return Convert.ToString(HttpContext.Current.Session("EmployeeId")) = "-1"
    End Function

    ''' <summary>
    ''' True when a member of staff is signed in (any EmployeeId other than "-1").
    ''' </summary>
    Private Shared Function IsLoggedInAsEmployee() As Boolean
        Dim employeeId As String = Convert.ToString(HttpContext.Current.Session("EmployeeId"))
        Return employeeId <> "" AndAlso employeeId <> "-1"
    End Function

    ''' <summary>
    ''' True when staff of the provider, company "1", is signed in.
    ''' </summary>
    Public Shared Function IsLoggedInAsProvider() As Boolean
        Return IsLoggedInAsEmployee() AndAlso Convert.ToString(HttpContext.Current.Session("CompanyId")) = "1"
    End Function

    ''' <summary>
    ''' True when staff of a reseller, any company other than "1", is signed in.
    ''' </summary>
    Public Shared Function IsLoggedInAsReseller() As Boolean
        Return IsLoggedInAsEmployee() AndAlso Convert.ToString(HttpContext.Current.Session("CompanyId")) <> "1"
    End Function

    ''' <summary>
    ''' True when a contact of a customer, not the customer, is signed in: start-up keeps the
    ''' contact's id in IsContactOfCustomer, and "0" for everyone else.
    ''' </summary>
    Public Shared ReadOnly Property IsLoggedInAsCustomerContact() As Boolean
        Get
            Dim contactId As String = Convert.ToString(HttpContext.Current.Session("IsContactOfCustomer"))
            Return contactId <> "" AndAlso contactId <> "0"
        End Get
    End Property

    ''' <summary>
    ''' True when the signed-in member of staff has the read-only role, as start-up stored it.
    ''' </summary>
    Public Shared Function HasReadOnlyRole() As Boolean
        Dim readOnlyRole As Object = HttpContext.Current.Session("ReadOnlyRole")
        Return readOnlyRole IsNot Nothing AndAlso Convert.ToBoolean(readOnlyRole)
    End Function

    ''' <summary>
    ''' True when the signed-in member of staff is a sub-reseller. Looked up once per sign-in and
    ''' kept in the session; start-up and Personalize clear it.
    ''' </summary>
    Public Shared Function IsSubReseller() As Boolean
        If HttpContext.Current.Session("IsSubReseller") Is Nothing Then
            HttpContext.Current.Session("IsSubReseller") = IsLoggedInAsEmployee() AndAlso SystemSettings.IsSubResellerEmployee(HttpContext.Current.Session("EmployeeId"))
        End If
        Return HttpContext.Current.Session("IsSubReseller")
    End Function

    ''' <summary>
    ''' The signed-in member of staff when it is a sub-reseller's (its EmployeeId, which the
    ''' sub-reseller's lists and figures are narrowed by), else "0".
    ''' </summary>
    Public Shared ReadOnly Property SubResellerId As String
        Get
            If IsSubReseller() Then Return Convert.ToString(HttpContext.Current.Session("EmployeeId"))
            Return "0"
        End Get
    End Property

    ''' <summary>
    ''' The role of the signed-in member of staff (HB_tblEmployees.RoleId), 0 for customers.
    ''' </summary>
    Public Shared ReadOnly Property StaffRoleId As Integer
        Get
            If Not IsLoggedInAsEmployee() Then Return 0
            Using employee As SqlClient.SqlDataReader = SystemSettings.GetEmployeeById(HttpContext.Current.Session("EmployeeId"))
                If employee.Read() Then Return CInt(employee("RoleId"))
            End Using
            Return 0
        End Get
    End Property

#End Region

End Class
