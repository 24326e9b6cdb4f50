Imports System.Web
Imports RendaVik.TalriRel.DBCore

Partial Public Class Helper

#Region "Signed-in staff"

    ''' <summary>
    ''' The signed-in sub-reseller employee's id, which narrows lists and counts to the sub-reseller's
    ''' company; "0" when the user is not a sub-reseller.
    ''' </summary>
    Public Shared ReadOnly Property SubResellerId As String
        Get
            If IsSubReseller() Then Return Convert.ToString(HttpContext.Current.Session("EmployeeId"))
            Return "0"
        End Get
    End Property

    ''' <summary>
    ''' The role of the signed-in member of staff (HB_tblRoles); "0" for a customer or a member of staff
    ''' without a role.
    ''' </summary>
    Public Shared ReadOnly Property StaffRoleId As String
        Get
            Dim employeeId As String = Convert.ToString(HttpContext.Current.Session("EmployeeId"))
            If employeeId = "" OrElse employeeId = "-1" Then Return "0"
            Using dr As SqlClient.SqlDataReader = SystemSettings.GetEmployeeById(employeeId)
                If Not dr.Read() Then Return "0"
                Return Convert.ToString(dr("RoleId"))
            End Using
        End Get
    End Property

#End Region

End Class
