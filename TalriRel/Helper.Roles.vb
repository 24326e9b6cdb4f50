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
    ''' The signed-in sub-reseller's employee id ("0" when a sub-reseller is not signed in): the lists of
    ''' resellers, customers and totals are then those of the sub-reseller's company.
    ''' </summary>
    Public Shared ReadOnly Property SubResellerId As String
        Get
            If IsSubReseller() Then Return Convert.ToString(HttpContext.Current.Session("EmployeeId"))
            Return "0"
        End Get
    End Property

    ''' <summary>
    ''' The role (HB_tblRoles.RoleId) of the signed-in member of staff, "0" for a customer. Looked up once
    ''' per sign-in and kept in the session as StaffRoleId.
    ''' </summary>
    Public Shared ReadOnly Property StaffRoleId As String
        Get
            If Not IsLoggedInAsEmployee() Then Return "0"
            If HttpContext.Current.Session("StaffRoleId") Is Nothing Then
                Dim roleId As String = "0"
                Using employee As SqlClient.SqlDataReader = SystemSettings.GetEmployeeById(HttpContext.Current.Session("EmployeeId"))
                    If employee.Read() Then roleId = Convert.ToString(employee("RoleId"))
                End Using
                HttpContext.Current.Session("StaffRoleId") = roleId
            End If
            Return Convert.ToString(HttpContext.Current.Session("StaffRoleId"))
        End Get
    End Property

#End Region

End Class
