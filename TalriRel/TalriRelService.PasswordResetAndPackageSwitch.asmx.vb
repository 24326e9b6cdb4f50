Imports RendaVik.O365.DataModels
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.Utility
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.RemoteServer.RemoteServerModels
Imports System.Web.UI
Imports Resources
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes
Imports ServiceHostingBase = RendaVik.TalriRel.BusinessObjects.Hosting.ServiceHostingBase

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Package Functions"
    ''' <summary>
    ''' Five SOAP operations on the service class: list payment groups, delete a credit card, reset
    ''' a customer or reseller password, reset an employee password, and switch a hosted
    ''' subscription package. Each one reads the caller's identity from the shared MPHeader SOAP
    ''' header and runs only when that header is present and Validate() succeeds. Company, employee
    ''' and API user name from the header scope the business call and go into the audit text. Every
    ''' audit write sits in its own Try with an empty Catch, so a logging failure never changes what
    ''' the caller gets back. On failed authentication four operations throw
    ''' AuthenticationException, while SwitchSubscriptionPackage returns a ResponseArguments with
    ''' the InvalidAuthentication code instead.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of available payment groups")>
    <SoapHeader("MPHeader")>
    Public Function GetAllPaymentGroups() As PaymentGroup()

        ' AndAlso short-circuits, so Validate() is not called when the header is missing, and both
        ' cases fall through to the Else branch.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Only groups belonging to the caller's company are fetched. Any exception here is not
            ' caught and reaches the caller.
            Dim groups() = PaymentGroup.GetList(MPHeader.CompanyId)

            'Audit Log
            Try
                ' The display message carries no parameters, while the log message adds company,
                ' employee and API user name. The same pattern is used throughout this class.
                Dim AuditSuccessDisplayMessage As String = "GetAllPaymentGroups: List of available payment groups fetched successfully."
                Dim AuditSuccessLogMessage As String = "GetAllPaymentGroups: List of available payment groups fetched successfully."
                AuditSuccessLogMessage &= " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Package, Constants.EventItem.GetAllPaymentGroups, AuditSuccessDisplayMessage, AuditSuccessLogMessage, Constants.ResponseType.Success, Me.AuditAccount)
            Catch ex As Exception
                'Catch Block Added for Audit Log
            End Try

            ' The groups are returned whether or not the audit write above succeeded.
            Return groups

        Else
            'Audit Log
            Try
                ' Neither failure message reads MPHeader, because on this branch the header may be
                ' Nothing and dereferencing it would throw.
                Dim AuditFailureDisplayMessage As String = "GetAllPaymentGroups: Error in getting List of available payment groups. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditFailureLogMessage As String = "GetAllPaymentGroups: Error in getting available payment groups. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Package, Constants.EventItem.GetAllPaymentGroups, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'Catch Block Added for Audit Log
            End Try

            ' The failure is logged first, then surfaced as an exception, which SOAP returns as a
            ' fault rather than a ResponseArguments.
            Throw New AuthenticationException(Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")

        End If

    End Function
#End Region

#Region "Billing"
    <WebMethod(EnableSession:=True, Description:="Public Web-Method to Delete credit card profile")>
    <SoapHeader("MPHeader")>
    Public Function DeleteCreditCard(ByVal CardId As Integer) As ResponseArguments

        ' Same header and Validate() gate as the other operations; a failure goes to the Else
        ' branch, which logs and throws.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The ownership check runs before deletion: the detail lookup is scoped by both CardId
            ' and the caller's CompanyId, so a reader with no rows means the card is not in this
            ' company.
            Try
                Using reader As SqlClient.SqlDataReader = Billing.GetCreditCardDetail(CardId, MPHeader.CompanyId)
                    ' Returning from inside Using still disposes the reader.
                    If Not reader.HasRows Then
                        Return New ResponseArguments("Validate credit card company", ResponseCodes.InvalidCycle, "Invalid credit card, record does not belong to current company.", False)
                    End If
                    ' On the path where a row is found, the reader is closed explicitly before End
                    ' Using disposes it.
                    reader.Close()
                End Using
            Catch ex As Exception
                ' Exceptions whose message contains "no records found" (a case-sensitive match
                ' here) are treated as a card that does not belong to the company. Both this and
                ' the generic error below use the InvalidCycle code with IsSuccess False.
                If ex.Message.Contains("no records found") Then
                    Return New ResponseArguments("Validate credit card company", ResponseCodes.InvalidCycle, "Invalid credit card, record does not belong to current company.", False)
                End If
                ' Any other lookup failure returns a generic validation error, and no deletion is
                ' attempted.
                Return New ResponseArguments("Validate credit card company", ResponseCodes.InvalidCycle, "Error in validating credit card.", False)
            End Try

            ' This point is reached only after the card is confirmed to belong to the caller's
            ' company.
            Try
                Billing.DelteCreditCards(CardId)

                'Audit Log
                Try
                    Dim AuditSuccessDisplayMessage As String = "DeleteCreditCard: credit card profile deleted successfully."
                    Dim AuditSuccessLogMessage As String = "DeleteCreditCard: credit card profile deleted successfully."
                    AuditSuccessLogMessage &= " Parameters: CardId=" & CardId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.CreditCard, Constants.EventItem.DeleteCreditCard, AuditSuccessDisplayMessage, AuditSuccessLogMessage, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception
                    'Catch Block Added for Audit Log
                End Try

                ' The message text comes from the Content resource class, so it follows the
                ' thread's UI culture.
                Return New ResponseArguments("Delete Credit Card", ResponseCodes.Success, Content.EGN0000011, True)
            Catch ex As Exception

                ' When deletion throws, the card is disabled instead. An exception from
                ' DisableCreditCard is not caught here and reaches the caller.
                Billing.DisableCreditCard(CardId, False)

                'Audit Log
                Try
                    ' This outcome is audited with ResponseType.Success, and its display message
                    ' reports disable rather than delete.
                    Dim AuditPartialContentDisplayMessage As String = "DeleteCreditCard: credit card profile is not deleted but disabled successfully. Reason=" & Constants.ResponseCodes.Disable.ToString & " " & Content.String356
                    Dim AuditPartialContentLogMessage As String = "DeleteCreditCard: credit card profile is not deleted but disabled successfully. Parameters: Reason=" & Constants.ResponseCodes.Disable.ToString & " " & Content.String356
                    AuditPartialContentLogMessage &= ", CardId=" & CardId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.CreditCard, Constants.EventItem.DeleteCreditCard, AuditPartialContentDisplayMessage, AuditPartialContentLogMessage, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex2 As Exception
                    'Catch Block Added for Audit Log
                End Try

                ' IsSuccess is True with the Disable code, so a client must check the response
                ' code to tell a real deletion from a disable.
                Return New ResponseArguments("Disable Credit Card", ResponseCodes.Disable, Content.String356, True)
            End Try
        Else
            'Audit Log
            Try
                ' The failure is audited without MPHeader fields, since the header may be Nothing
                ' on this branch.
                Dim AuditFailureDisplayMessage As String = "DeleteCreditCard: Error in deleting credit card profile. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditFailureLogMessage As String = "DeleteCreditCard: Error in deleting credit card profile. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.CreditCard, Constants.EventItem.DeleteCreditCard, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'Catch Block Added for Audit Log
            End Try

            Throw New AuthenticationException(Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")

        End If

    End Function
#End Region

#Region "Customer"
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to reset customer/reseller password")>
    <SoapHeader("MPHeader")>
    Public Function ResetCustomerPassword(ByVal LoginName As String, ByVal NewPassword As String, ByVal IsReseller As Boolean) As ResponseArguments

        ' Sanitizing happens before the authentication check, and the login name and password use
        ' different sanitizers. The sanitized login name is the one logged and passed on.
        LoginName = Utility.Sanitize(LoginName)
        NewPassword = Utility.SanitizeHtml(NewPassword)

        ' Only the password reset itself is gated; the sanitizing above has already run.
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' Customer.ResetCustomerPassword builds the ResponseArguments itself, and any
            ' exception from it is not caught here. The reset is scoped to the caller's company
            ' and to the customer or reseller flag.
            Dim ra = Customer.ResetCustomerPassword(MPHeader.CompanyId, LoginName, NewPassword, IsReseller)

            'Audit Log
            Try
                ' The success entry is written without inspecting ra, so it records that the call
                ' returned rather than what ra reports.
                Dim AuditSuccessDisplayMessage As String = "ResetCustomerPassword: Customer/reseller password reset successfully."
                Dim AuditSuccessLogMessage As String = "ResetCustomerPassword: Customer/reseller password reset successfully."
                AuditSuccessLogMessage &= " Parameters: LoginName=" & LoginName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.ResetPassword, AuditSuccessDisplayMessage, AuditSuccessLogMessage, Constants.ResponseType.Success, Me.AuditAccount)
            Catch ex As Exception
                'Catch Block Added for Audit Log
            End Try

            Return ra

        Else
            'Audit Log
            Try
                ' Logged before the throw below; no MPHeader fields are read because the header
                ' may be Nothing.
                Dim AuditFailureDisplayMessage As String = "ResetCustomerPassword: Error in resetting Customer/reseller password. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditFailureLogMessage As String = "ResetCustomerPassword: Error in resetting Customer/reseller password. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Customer, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'Catch Block Added for Audit Log
            End Try

            Throw New AuthenticationException(Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function
#End Region

#Region "Employee"
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to reset employee password")>
    <SoapHeader("MPHeader")>
    Public Function ResetEmployeePassword(ByVal LoginName As String, ByVal NewPassword As String) As ResponseArguments

        ' Same sanitizing as ResetCustomerPassword; it also runs before authentication.
        LoginName = Utility.Sanitize(LoginName)
        NewPassword = Utility.SanitizeHtml(NewPassword)

        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' ra is set either on the success path or by one branch of the Catch, and then
            ' returned at the end.
            Dim ra As ResponseArguments = Nothing
            Try

                ' This check runs before the reset. An exception from either call skips the
                ' success response and is mapped below by its message text.
                Clients.CheckCustomer(LoginName)
                SystemSettings.ResetEmployeePassword(MPHeader.CompanyId, LoginName, NewPassword)
                ' Success is reported only after both calls above return without throwing.
                ra = New ResponseArguments("Employee Password reset", ResponseCodes.Success, "Password updated successfully", True)

                'Audit Log
                Try
                    ' This nested Try keeps an audit failure out of the outer Catch, which would
                    ' otherwise overwrite the success ra with a failure.
                    Dim AuditSuccessDisplayMessage As String = "ResetEmployeePassword: Employee password reset successfully."
                    Dim AuditSuccessLogMessage As String = "ResetEmployeePassword: Employee password reset successfully."
                    AuditSuccessLogMessage &= " Parameters: LoginName=" & LoginName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Employee, Constants.EventItem.ResetPassword, AuditSuccessDisplayMessage, AuditSuccessLogMessage, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception
                    'Catch Block Added for Audit Log
                End Try

            Catch ex As Exception
                ' The match ignores case, so "No Records Found" is treated the same as "no records
                ' found" and mapped to InvalidAuthentication.
                If ex.Message.ToLower.Contains("no records found") Then

                    ra = New ResponseArguments("Employee Password reset", ResponseCodes.InvalidAuthentication, "record with given loginname does not exist", False)

                    'Audit Log
                    Try
                        Dim AuditFailureDisplayMessage As String = "ResetEmployeePassword: Error in resetting Employee password. Reason=record with given loginname does not exist."
                        Dim AuditFailureLogMessage As String = "ResetEmployeePassword: Error in resetting Employee password. Parameters: Reason=record with given loginname does not exist. LoginName=" & LoginName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Employee, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
                    Catch ex2 As Exception
                        'Catch Block Added for Audit Log
                    End Try

                Else

                    ' Every other error returns its raw exception message to the caller under the
                    ' Disable code.
                    ra = New ResponseArguments("Employee Password reset", ResponseCodes.Disable, ex.Message, False)

                    'Audit Log
                    Try
                        Dim AuditFailureDisplayMessage As String = "ResetEmployeePassword: Error in resetting Employee password. Reason=" & Constants.ResponseCodes.Disable.ToString & " " & ex.Message
                        Dim AuditFailureLogMessage As String = "ResetEmployeePassword: Error in resetting Employee password. Parameters: Reason=" & Constants.ResponseCodes.Disable.ToString & " " & ex.Message & " LoginName=" & LoginName & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Employee, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
                    Catch exDisable As Exception
                        'Catch Block Added for Audit Log
                    End Try

                End If

            End Try

            ' ra is never Nothing here, because every path through the Try and Catch assigns it.
            Return ra

        Else
            'Audit Log
            Try
                Dim AuditFailureDisplayMessage As String = "ResetEmployeePassword: Error in resetting Employee password. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditFailureLogMessage As String = "ResetEmployeePassword: Error in resetting Employee password. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Employee, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
            Catch ex As Exception
                'Catch Block Added for Audit Log
            End Try

            ' Unlike a failed reset, a failed authentication is thrown rather than returned.
            Throw New AuthenticationException(Constants.ResponseCodes.InvalidAuthentication.ToString & ", Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function
#End Region

#Region "Skype4B"
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Switch Skype4B Subscription/Package")>
    <SoapHeader("MPHeader")>
    Public Function SwitchSubscriptionPackage(ByVal HostingId As Integer, ByVal HostingType As Hosting.Constants.ServiceTypes, ByVal NewPackageId As Integer, ByVal CycleId As Integer, ByVal Comments As String) As ResponseArguments

        ' The label comes from the enum member name with underscores turned into spaces, so a
        ' member named X_Y gives "Switch X Y Subscription". It is computed before the gate,
        ' because the failure response also uses it.
        Dim MethodDisplayName As String = "Switch " & HostingType.ToString.Replace("_", " ") & " Subscription"

        ' Every path inside this If returns, so the code after End If runs only when the header is
        ' missing or Validate() fails.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Try
                ' These three hosting types are rejected before any work is done; every other
                ' ServiceTypes value goes on to SwitchPackage.
                If HostingType = Hosting.Constants.ServiceTypes.EMailHosting OrElse HostingType = Hosting.Constants.ServiceTypes.WindowsHosting OrElse HostingType = Hosting.Constants.ServiceTypes.LinuxHosting Then
                    Return New ResponseArguments(MethodDisplayName, ResponseCodes.InvalidOperationRequest, "Invalid operation request", False)
                End If

                ' SwitchPackage returns a service-queue id, and the response reports the task as
                ' added to the queue under that id.
                Dim ServiceQueueId As String = ServiceHostingBase.SwitchPackage(HostingId, MPHeader.CompanyId, HostingType, MPHeader.EmployeeId, NewPackageId, CycleId, Comments)
                ' The queue id appears both in the message text and as the extra ResponseArguments
                ' argument, so a client can read it without parsing the text.
                Dim ra As New ResponseArguments(MethodDisplayName, ResponseCodes.Success, "Operation was successful. Task is added to Service Queue having ID: " & ServiceQueueId, True, ServiceQueueId)

                'Audit Log
                Try
                    ' Every audit entry in this method is filed under EventGroup.Skype4B with
                    ' EventItem.ResetPassword, whatever its outcome.
                    Dim AuditSuccessDisplayMessage As String = "SwitchSubscriptionPackage: Operation was successful. Task is added to Service Queue having ID: " & ServiceQueueId
                    Dim AuditSuccessLogMessage As String = "SwitchSubscriptionPackage: Operation was successful. Task is added to Service Queue having ID: " & ServiceQueueId
                    AuditSuccessLogMessage &= " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Skype4B, Constants.EventItem.ResetPassword, AuditSuccessDisplayMessage, AuditSuccessLogMessage, Constants.ResponseType.Success, Me.AuditAccount)
                Catch ex As Exception
                    'Catch Block Added for Audit Log
                End Try

                Return ra
            Catch ex As ArgumentNullException

                'Audit Log
                Try
                    ' ArgumentNullException maps to ServerError. This Catch and the
                    ' ArgumentOutOfRangeException one must stay above Catch ArgumentException,
                    ' since both types derive from it and would otherwise never be reached.
                    Dim AuditFailureDisplayMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.ServerError.ToString & " " & ex.Message
                    Dim AuditFailureLogMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.ServerError.ToString & " " & ex.Message
                    AuditFailureLogMessage &= " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Skype4B, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
                Catch ex2 As Exception
                    'Catch Block Added for Audit Log
                End Try

                Return New ResponseArguments(MethodDisplayName, ResponseCodes.ServerError, ex.Message, False)

            Catch ex As ArgumentOutOfRangeException
                'Audit Log
                Try
                    ' An out-of-range argument maps to InvalidCycle, and ex.Message is passed back
                    ' to the caller.
                    Dim AuditFailureDisplayMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.InvalidCycle.ToString & " " & ex.Message
                    Dim AuditFailureLogMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.InvalidCycle.ToString & " " & ex.Message
                    AuditFailureLogMessage &= " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Skype4B, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
                Catch ex2 As Exception
                    'Catch Block Added for Audit Log
                End Try

                Return New ResponseArguments(MethodDisplayName, ResponseCodes.InvalidCycle, ex.Message, False)

            Catch ex As ArgumentException
                'Audit Log
                Try
                    ' Any remaining ArgumentException also maps to InvalidCycle.
                    Dim AuditFailureDisplayMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.InvalidCycle.ToString & " " & ex.Message
                    Dim AuditFailureLogMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.InvalidCycle.ToString & " " & ex.Message
                    AuditFailureLogMessage &= " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Skype4B, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
                Catch ex2 As Exception
                    'Catch Block Added for Audit Log
                End Try

                Return New ResponseArguments(MethodDisplayName, ResponseCodes.InvalidCycle, ex.Message, False)

            Catch ex As Exception
                'Audit Log
                Try
                    ' Every other exception is reported as InvalidPackage with its raw message.
                    Dim AuditFailureDisplayMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.InvalidPackage.ToString & " " & ex.Message
                    Dim AuditFailureLogMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Reason=" & Constants.ResponseCodes.InvalidPackage.ToString & " " & ex.Message
                    AuditFailureLogMessage &= " Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                    SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Skype4B, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
                Catch ex2 As Exception
                    'Catch Block Added for Audit Log
                End Try

                Return New ResponseArguments(MethodDisplayName, ResponseCodes.InvalidPackage, ex.Message, False)
            End Try

        End If

        'Audit Log
        Try
            ' Reached only on failed authentication. MPHeader is not read here because it may be
            ' Nothing.
            Dim AuditFailureDisplayMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
            Dim AuditFailureLogMessage As String = "SwitchSubscriptionPackage: Error in switching subscription package. Parameters: Reason=" & Constants.ResponseCodes.InvalidAuthentication.ToString & " Invalid API credentials or client IP or API status is disabled."
            SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.Skype4B, Constants.EventItem.ResetPassword, AuditFailureDisplayMessage, AuditFailureLogMessage, Constants.ResponseType.Failure, Me.AuditAccount)
        Catch ex As Exception
            'Catch Block Added for Audit Log
        End Try

        ' Unlike the other operations in this class, failed authentication is returned as a
        ' ResponseArguments with IsSuccess False, not thrown.
        Return New ResponseArguments(MethodDisplayName, ResponseCodes.InvalidAuthentication, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
    End Function
#End Region

End Class
