' Serves billing, payment-group, invoice and plan-product lookups as SOAP web methods on the
' shared service class. Every working method follows one path: it requires the SOAP header in
' MPHeader and a passing Validate(), fetches data scoped to MPHeader.CompanyId, writes a
' successful audit entry and returns the data. If the check fails, it writes an unsuccessful audit
' entry and throws AuthenticationException. Audit writes sit in empty Try/Catch blocks, so a
' logging failure cannot change what a caller receives. GetPlanOffers is the exception to this
' path: it only throws.
Imports System.Data.Common
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Services.Description
Imports System.Security.Cryptography
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Drawing

Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports BusinessObjects.Resources
Imports BusinessObjects.Provisioning
Imports RendaVik.TalriRel.RemoteServer
Imports BusinessObjects.Provisioning.Billing
Imports RendaVik.TalriRel.DataModels

Imports BusinessObjects.Authentication
Imports Fido2NetLib
Imports System.Runtime
Imports System.Web.Configuration
Imports BusinessObjects.Hosting
Imports BusinessObjects.Enums
Imports BusinessObjects.DomainRegistration
Imports BusinessObjects.Network
Imports BusinessObjects.Users
Imports BusinessObjects.App_Code
Imports RendaVik.TalriRel.DataModels.DomainRegistration

Imports BusinessObjects.UserAccess
Imports RendaVik.TalriRel.DataModels.UserAccess
Imports Google.Authenticator
Imports BusinessObjects.General
Imports System.Web.Hosting
Imports RendaVik.O365.DataModels

Imports obout_Editor
Imports BusinessObjects.SoftwareProducts
Imports BusinessObjects.ProjectManagement
Imports System.Web.Script.Services.ScriptMethodAttribute
Imports System.Web.Script
Imports RendaVik.TalriRel.DataModels.Provisioning

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Billing"

    ''' <summary>
    ''' Returns the billing cycles for one plan and payment group, limited to the calling company's
    ''' data.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Billing Cycles for given service plan and payment group")>
    <SoapHeader("MPHeader")>
    Public Function GetBillingCycles(ByVal PlanId As Integer, ByVal PaymentGroupId As Integer) As BusinessObjects.Hosting.BillingCycle()
        ' AndAlso short-circuits, so Validate() is skipped when the header is absent, and a
        ' missing header and a failed validation take the same rejection branch.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lstBillingCycles As List(Of BusinessObjects.Hosting.BillingCycle) = Nothing

            ' The company filter comes from the authenticated header, not from a request argument.
            ' A caller can therefore only see cycles of the company its credentials belong to.
            lstBillingCycles = BusinessObjects.Hosting.BillingCycle.GetCyclesList(PlanId, PaymentGroupId, MPHeader.CompanyId)

            ' Audit logging runs after the data is fetched. Any exception it raises is swallowed,
            ' so the list is still returned.
            Try
                Dim AuditHead As String = "GetBillingCycles: List of Billing Cycles for given service plan and payment group fetched successfully."
                ' For example, PlanId=5, PaymentGroupId=2 and a header CompanyId of 7 give
                ' "Parameters: PaymentGroupId=2, PlanId=5, CompanyId=7, EmployeeId=...,
                ' APIUserName=...", followed by the header's employee and user name.
                Dim AuditText As String = "GetBillingCycles: List of Billing Cycles for given service plan and payment group fetched successfully. Parameters: PaymentGroupId=" & PaymentGroupId & ", PlanId=" & PlanId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetBillingCycles, AuditHead, AuditText, Constants.ResponseType.Successful, AuditAccount)
            Catch ex As Exception
            End Try

            ' ToArray converts the list into the array type the SOAP contract declares. It needs
            ' GetCyclesList to have returned a list object.
            Return lstBillingCycles.ToArray()
        Else
            Try
                ' Enum.GetName yields the member name of InvalidCredentials, so the reason text
                ' begins with that name. Head and text are built identically here.
                Dim AuditHead As String = "GetBillingCycles: Error in getting List of Billing Cycles for given service plan and payment group. Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditText As String = "GetBillingCycles: Error in getting List of Billing Cycles for given service plan and payment group. Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetBillingCycles, AuditHead, AuditText, Constants.ResponseType.Unsuccessful, AuditAccount)
            Catch ex As Exception
            End Try

            ' The exception message reuses the same enum name plus a fixed explanation, so the
            ' caller sees the same reason that was audited.
            Throw New AuthenticationException([Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

#Region "Payment"
    ''' <summary>
    ''' Returns the payment groups of a plan, following the same validate, fetch, audit and return
    ''' sequence as GetBillingCycles.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of payemnt groups for given service plan and Company")>
    <SoapHeader("MPHeader")>
    Public Function GetPaymentGroups(ByVal PlanId As Integer, ByVal CompanyId As Integer) As BusinessObjects.PaymentGroup()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lstPaymentGroups As List(Of BusinessObjects.PaymentGroup) = Nothing

            ' The lookup and the audit text both use MPHeader.CompanyId, so results are tied to
            ' the authenticated company.
            lstPaymentGroups = BusinessObjects.Hosting.HostingPlan.GetPaymentGroupsOfPlan(PlanId, MPHeader.CompanyId)

            Try
                Dim AuditHead As String = "GetPaymentGroups: List of payment groups for given service plan fetched successfully."
                Dim AuditText As String = "GetPaymentGroups: List of payment groups for given service plan fetched successfully. Parameters: PlanId=" & PlanId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetPaymentGroups, AuditHead, AuditText, Constants.ResponseType.Successful, AuditAccount)
            Catch ex As Exception
            End Try

            Return lstPaymentGroups.ToArray()
        Else
            Try
                Dim AuditHead As String = "GetPaymentGroups: Error in getting List of payment groups for given service plan. Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditText As String = "GetPaymentGroups: Error in getting List of payment groups for given service plan. Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetPaymentGroups, AuditHead, AuditText, Constants.ResponseType.Unsuccessful, AuditAccount)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException([Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

#Region "Invoices"
    ''' <summary>
    ''' Returns the invoice identifiers of one customer as strings, within the header's company.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of InvoiceIds against CustomerId")>
    <SoapHeader("MPHeader")>
    Public Function GetInvoicesByCustomer(ByVal CustomerId As Integer) As String()
        ' The validated branch overwrites this initial value and the other branch throws, so
        ' callers only receive what GetInvoicesAgainstCustomer returned.
        Dim lstInvoices As String() = {""}
        If MPHeader IsNot Nothing AndAlso Validate() Then
            lstInvoices = RendaVik.TalriRel.DBCore.Billing.GetInvoicesAgainstCustomer(CustomerId, MPHeader.CompanyId)
            Try
                Dim AuditHead As String = "GetInvoicesByCustomer: InvoiceIds against CustomerId " & CustomerId & " fetched successfully."
                ' The audit text extends the head with the request parameters and the header
                ' identity, so the head appears at the start of the full text.
                Dim AuditText As String = AuditHead & " Parameters: CustomerId=" & CustomerId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetInvoicesByCustomer, AuditHead, AuditText, Constants.ResponseType.Successful, AuditAccount)
            Catch ex As Exception
            End Try
        Else
            Try
                Dim AuditHead As String = "GetInvoicesByCustomer: Error in getting InvoiceIds against CustomerId " & CustomerId & ". Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."

                ' The same string is passed as both audit head and audit text, since the rejection
                ' message already carries the reason.
                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetInvoicesByCustomer, AuditHead, AuditHead, Constants.ResponseType.Unsuccessful, AuditAccount)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException([Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & ", Invalid API credentials or client IP or API status is disabled.")

        End If
        ' The return sits outside the If, but it is only reached through the validated branch,
        ' because the Else branch always throws first.
        Return lstInvoices
    End Function

    ''' <summary>
    ''' Returns one invoice with its details, looked up by identifier within the header's company.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Invoice Detail against InvoiceId")>
    <SoapHeader("MPHeader")>
    Public Function GetInvoiceDetail(ByVal InvoiceId As Integer) As BusinessObjects.Billing.Invoice
        ' Starts as Nothing and is set only in the validated branch. The Else branch throws before
        ' the return.
        Dim lstInvoice As BusinessObjects.Billing.Invoice = Nothing
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Company scoping means an invoice identifier from another company is looked up under
            ' the caller's company, not the owner's.
            lstInvoice = BusinessObjects.Billing.GetInvoicewithDetails(InvoiceId, MPHeader.CompanyId)
            Try
                Dim AuditHead As String = "GetInvoiceDetail: Invoice details against " & InvoiceId & " fetched successfully."
                Dim AuditText As String = AuditHead & " Parameters: InvoiceId=" & InvoiceId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetInvoiceDetail, AuditHead, AuditText, Constants.ResponseType.Successful, AuditAccount)
            Catch ex As Exception
            End Try
        Else
            Try
                ' The invoice identifier is written into the rejection audit head, so failed
                ' attempts can be traced per invoice.
                Dim AuditHead As String = "GetInvoiceDetail: Error in getting InvoiceDetail against InvoiceId " & InvoiceId & ". Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetInvoiceDetail, AuditHead, AuditHead, Constants.ResponseType.Unsuccessful, AuditAccount)
            Catch ex As Exception
            End Try

            Throw New AuthenticationException([Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & ", Invalid API credentials or client IP or API status is disabled.")
        End If
        Return lstInvoice
    End Function
#End Region

#Region "Plan Offers"
    ''' <summary>
    ''' Kept as a web method so the contract still lists it, but every call ends in an exception.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of csp plan offers for given service plan ,payment group and billing cycle")>
    <SoapHeader("MPHeader")>
    Public Function GetPlanOffers(ByVal PlanId As Integer, ByVal PaymentGroupId As Integer, ByVal BillingCycleId As Integer) As BusinessObjects.Hosting.CSPPlanOffers()
        ' The throw happens before any header check or audit write, so a call is rejected the same
        ' way with or without valid credentials, and no audit entry is made.
        Throw New InvalidOperationException("Legacy CSP offers is no longer supported")
    End Function
#End Region

#Region "Csp Commercial SaaS Products"
    ''' <summary>
    ''' Returns the commercial SaaS products configured for a plan and payment group, using the same
    ''' guarded sequence as the other lookups.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of csp plan commercial SaaS products for given service plan and payment group.")>
    <SoapHeader("MPHeader")>
    Public Function GetPlanCSPCommercialSaaSProducts(ByVal PlanId As Integer, ByVal PaymentGroupId As Integer) As BusinessObjects.Hosting.CSPCommercialSaaSProduct()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Dim lstPlanCSPCommercialSaaSProducts As List(Of BusinessObjects.Hosting.CSPCommercialSaaSProduct)

            ' GetAll takes the company identifier first, unlike GetCyclesList, which takes it
            ' last. Keep this order when changing the arguments.
            lstPlanCSPCommercialSaaSProducts = BusinessObjects.Hosting.CSPCommercialSaaSProduct.GetAll(MPHeader.CompanyId, PlanId, PaymentGroupId)

            Try
                Dim AuditHead As String = "GetPlanCSPCommercialSaaSProducts: List of CSP plan commercial SaaS products for given service plan and payment group fetched successfully."
                Dim AuditText As String = "GetPlanCSPCommercialSaaSProducts: List of CSP plan commercial SaaS products for given service plan and payment group fetched successfully. Parameters: PaymentGroupId=" & PaymentGroupId & ", PlanId=" & PlanId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetPlanCSPCommercialSaaSProducts, AuditHead, AuditText, Constants.ResponseType.Successful, AuditAccount)
            Catch ex As Exception
            End Try

            ' The list becomes the array type declared by the SOAP signature, only after the audit
            ' attempt has run.
            Return lstPlanCSPCommercialSaaSProducts.ToArray()
        Else
            Try
                Dim AuditHead As String = "GetPlanCSPCommercialSaaSProducts: Error in getting List of CSP plan commercial SaaS products for given service plan and payment group. Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."
                Dim AuditText As String = "GetPlanCSPCommercialSaaSProducts: Error in getting List of CSP plan commercial SaaS products for given service plan and payment group. Parameters: Reason=" & [Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & " Invalid API credentials or client IP or API status is disabled."

                SystemSettings.InsertAuditLog(DateTime.Now, Constants.EventGroup.API, Constants.EventItem.API_GetPlanCSPCommercialSaaSProducts, AuditHead, AuditText, Constants.ResponseType.Unsuccessful, AuditAccount)
            Catch ex As Exception
            End Try

            ' The message format matches the other methods, so clients can parse the
            ' InvalidCredentials name in one way across all of them.
            Throw New AuthenticationException([Enum].GetName(GetType(BusinessObjects.Constants.ResponseCodes), BusinessObjects.Constants.ResponseCodes.InvalidCredentials) & ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function
#End Region

End Class
