' Serves SOAP web methods for domain work: checking whether a domain can be registered or
' transferred, listing TLDs (all of them or by payment group), pricing a TLD, and returning the
' TLD category, purpose and legal-type lists. Each method first needs the SOAP header bound to
' MPHeader to be present and Validate() to return True. If either fails, it writes an audit entry
' and throws an AuthenticationException. On success it calls the registrar layer or the hosting
' business objects, writes an audit entry with the caller's company, employee and API user name,
' and returns the result. Every audit write sits in its own empty Try/Catch, so a logging failure
' never changes what the caller receives.
Option Explicit On
Option Strict On
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Script.Services
Imports System.Web.Services.WebServiceBinding
Imports System.Collections.Generic
Imports System.Linq
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Math
Imports System.Web.Hosting
Imports Google.Authenticator
Imports RendaVik.TalriRel
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DBCore.Modules
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.DataModels.Hosting
Imports RendaVik.TalriRel.RemoteServer
Imports RendaVik.TalriRel.Utility
Imports Utility = RendaVik.TalriRel.Utility
Imports RendaVik.O365.DataModels

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Variables"
    ''' <summary>
    ''' The ASMX runtime fills this field from the incoming SOAP header for each method marked
    ''' SoapHeader("MPHeader"). It stays Nothing when the client sends no header, which is why every
    ''' method tests it before calling Validate(). Its CompanyId scopes the TLD queries, and
    ''' CompanyId, EmployeeId and UserName fill the audit details.
    ''' </summary>
    Public MPHeader As MPAuthenticationHeader
#End Region

#Region "Web Methods / API"

#Region "Domains API"

    ''' <summary>
    ''' Availability outcomes come back inside a ResponseArguments instead of as exceptions: an
    ''' available name gives Success with True, and an unavailable name or a failed lookup gives
    ''' TechnicalError with False. Only a failed header check raises an exception to the client.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to check domain availability for given top level and sub level domain on particular registrar")>
    <SoapHeader("MPHeader")>
    Public Function CheckDomainAvailability(ByVal SLD As String, ByVal TLD As String, ByVal RegistrarId As String) As ResponseArguments
        ' AndAlso short-circuits, so Validate() runs only when a header arrived. A missing header
        ' goes straight to the Else branch and the authentication-failure path without touching
        ' MPHeader's fields.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            Try
                ' The company id is handed to the registrar check as text (CompanyId 42 becomes
                ' "42"). Any exception raised here goes to the outer Catch below and is not read
                ' as "unavailable".
                Dim bCanRegister As Boolean = DomainRegistrars.General.CheckDomain(SLD, TLD, MPHeader.CompanyId.ToString(), RegistrarId)
                If bCanRegister Then
                    ' Title is the short audit summary with only SLD and TLD. Details repeats it
                    ' and adds the registrar, company, employee and API user name, so the entry
                    ' can be traced back to a caller.
                    Try
                        Dim Title As String = "CheckDomainAvailability: Check domain availability for given top level and sub level domain on particular registrar was successful, Domain is Available for Registration/Transfer. Parameters: " & "SLD=" & SLD & ", TLD=" & TLD
                        Dim Details As String = "CheckDomainAvailability: Check domain availability for given top level and sub level domain on particular registrar was successful, Domain is Available for Registration/Transfer. Parameters: " & "RegistrarId=" & RegistrarId & ", SLD=" & SLD & ", TLD=" & TLD & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_Domains, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                    Catch ex As Exception

                    End Try

                    ' The True flag with the Success code tells the client it may go on to
                    ' registration or transfer.
                    Return New ResponseArguments("Domain availibility check", BusinessObjects.Constants.ResponseCodes.Success, "Available for Registration/Transfer", True)
                Else
                    Try
                        Dim Title As String = "CheckDomainAvailability: Check domain availability for given top level and sub level domain on particular registrar was successful, Domain is not Available for Registration/Transfer. Parameters: " & "SLD=" & SLD & ", TLD=" & TLD
                        Dim Details As String = "CheckDomainAvailability: Check domain availability for given top level and sub level domain on particular registrar was successful, Domain is not Available for Registration/Transfer. Parameters: " & "RegistrarId=" & RegistrarId & ", SLD=" & SLD & ", TLD=" & TLD & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_Domains, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
                    Catch ex As Exception

                    End Try
                    ' An unavailable domain gets the TechnicalError code and False. The audit
                    ' entry above still records ResponseType.Success, because the lookup itself
                    ' finished.
                    Return New ResponseArguments("Domain availibility check", BusinessObjects.Constants.ResponseCodes.TechnicalError, "Not Available for Registration/Transfer", False)
                End If

            Catch ex As Exception
                ' An exception whose message is exactly "NI" (a case-sensitive comparison) becomes
                ' the "checking not available for this TLD" response. That response tells the
                ' client it may continue if it knows the domain is free. Any other message goes to
                ' the Else branch.
                If ex.Message = "NI" Then
                    Try
                        Dim Title As String = "CheckDomainAvailability: Error in checking domain availability, Domain checking is not Available for this TLD. Parameters: " & "SLD=" & SLD & ", TLD=" & TLD
                        Dim Details As String = "CheckDomainAvailability: Error in checking domain availability, Domain checking is not Available for this TLD. Parameters: " & "RegistrarId=" & RegistrarId & ", SLD=" & SLD & ", TLD=" & TLD & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_Domains, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
                    Catch ex1 As Exception

                    End Try
                    Return New ResponseArguments("Domain availibility check", BusinessObjects.Constants.ResponseCodes.TechnicalError, "Note: Domain checking is not available for this TLD. If you know this domain is available then continue.", False)
                Else
                    ' The nested Catch variable is named ex1 because ex is still in scope here,
                    ' and ex's message is needed for both the log text and the response.
                    Try
                        Dim Title As String = "CheckDomainAvailability: Error in checking domain availability, ExceptionDetails= Error in domain lookup. " & ex.Message.ToString() & " Parameters: " & "SLD=" & SLD & ", TLD=" & TLD
                        Dim Details As String = "CheckDomainAvailability: Error in checking domain availability, Error in domain lookup. " & ex.Message.ToString() & " Parameters: " & "RegistrarId=" & RegistrarId & ", SLD=" & SLD & ", TLD=" & TLD & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_Domains, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
                    Catch ex1 As Exception

                    End Try
                    ' The raw exception text is sent back to the client after the fixed prefix
                    ' "Error in domain lookup. ", and the same text is written into the audit
                    ' Title and Details.
                    Return New ResponseArguments("Domain availibility check", BusinessObjects.Constants.ResponseCodes.TechnicalError, "Error in domain lookup. " & ex.Message.ToString(), False)
                End If
            End Try
        Else
            ' No header fields are logged on this path, because MPHeader may be Nothing here. The
            ' entry records only the reason text, under API_SecurityError with
            ' ResponseType.Information.
            Try
                Dim Title As String = "CheckDomainAvailability: Error in checking domain availability. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "CheckDomainAvailability: Error in checking domain availability. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The audit attempt comes before the throw, so the denial is recorded even though the
            ' caller sees only the exception. The message is the ToString text of
            ' AuthenticationError, then a comma and the reason.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Returns the TLDs offered to the calling company. Unlike CheckDomainAvailability, this method
    ''' reports a disabled hosting setting or bad credentials by throwing, which reaches the client
    ''' as a SOAP fault. Errors from the TLD list query are not caught here and travel to the client
    ''' the same way.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Domain TLDs")>
    <SoapHeader("MPHeader")>
    Public Function GetTLDs() As BusinessObjects.Hosting.TLDInfo()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Company id 1 skips the settings lookup, so the hosting switch never blocks it. Every
            ' other company must have IsDomainHostingEnabled set, or the call is audited and
            ' rejected before any TLD query runs.
            If MPHeader.CompanyId <> 1 Then
                Dim setting As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
                If setting.IsDomainHostingEnabled = False Then
                    Try
                        Dim Title As String = "GetTLDs: Error in getting List of Domain TLDs. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Domain registration/transfer is not enabled"
                        Dim Details As String = "GetTLDs: Error in getting List of Domain TLDs. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Domain registration/transfer is not enabled, CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
                    Catch ex As Exception

                    End Try
                    ' This message joins the ToString text of AuthenticationError directly to the
                    ' reason, with no comma. Clients matching on the exact text should expect it
                    ' to differ from the credential-failure message below.
                    Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & "Domain registration/transfer is not enabled")
                End If
            End If

            ' The list is scoped by the caller's company id and turned into an array to match the
            ' declared return type. An empty list gives an empty array, not Nothing.
            Dim MD As BusinessObjects.Hosting.TLDInfo() = BusinessObjects.Hosting.TLDInfo.GetTLDList(MPHeader.CompanyId).ToArray()
            Try
                Dim Title As String = "GetTLDs: List of Domain TLDs fetched successfully."
                Dim Details As String = "GetTLDs: List of Domain TLDs fetched successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                ' The success entry is written only after the list has been built, so a failing
                ' query leaves no success record behind.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return MD
        Else
            Try
                Dim Title As String = "GetTLDs: Error in getting List of Domain TLDs. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "GetTLDs: Error in getting List of Domain TLDs. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Uses the same header gate and company-1 exemption as GetTLDs, but the query is narrowed to
    ''' one payment group. Every audit detail written after the header check passes also carries
    ''' PaymentGroupId.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Domain TLDs")>
    <SoapHeader("MPHeader")>
    Public Function GetTLDsByPaymentGroup(ByVal PaymentGroupId As Integer) As BusinessObjects.Hosting.TLDInfo()
        ' Validation runs before the payment group id is used, so an unauthenticated call never
        ' reaches GetTLDList.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            If MPHeader.CompanyId <> 1 Then
                Dim setting As CompanySettings = CompanySettings.GetCompanySettings(MPHeader.CompanyId)
                If setting.IsDomainHostingEnabled = False Then
                    Try
                        Dim Title As String = "GetTLDsByPaymentGroup: Error in getting List of Domain TLDs for given PaymentGroup. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Domain registration/transfer is not enabled"
                        Dim Details As String = "GetTLDsByPaymentGroup: Error in getting List of Domain TLDs for given PaymentGroup. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Domain registration/transfer is not enabled, PaymentGroupId=" & PaymentGroupId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                        SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
                    Catch ex As Exception

                    End Try
                    Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & "Domain registration/transfer is not enabled")
                End If
            End If

            ' The payment group id is passed on exactly as received. No range check happens here,
            ' so zero or negative values reach GetTLDList unchanged.
            Dim MD As BusinessObjects.Hosting.TLDInfo() = BusinessObjects.Hosting.TLDInfo.GetTLDList(MPHeader.CompanyId, PaymentGroupId).ToArray()
            Try
                Dim Title As String = "GetTLDsByPaymentGroup: List of Domain TLDs for given PaymentGroup fetched successfully."
                Dim Details As String = "GetTLDsByPaymentGroup: List of Domain TLDs for given PaymentGroup fetched successfully. Parameters: " & "PaymentGroupId=" & PaymentGroupId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return MD
        Else
            Try
                Dim Title As String = "GetTLDsByPaymentGroup: Error in getting List of Domain TLDs for given PaymentGroup. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "GetTLDsByPaymentGroup: Error in getting List of Domain TLDs for given PaymentGroup. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Prices one TLD for a given payment group and cycle. Unlike the two TLD list methods, there
    ''' is no hosting-enabled check here, so any caller that passes Validate() can ask for a price,
    ''' whatever its company id.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get TLD Price")>
    <SoapHeader("MPHeader")>
    Public Function GetTLDPrice(ByVal TLDId As Integer, ByVal PaymentGroupId As Integer, ByVal CycleId As Integer) As BusinessObjects.Hosting.TLDPriceInfo
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' All of the pricing work happens in the TLDPriceInfo constructor, using these six
            ' values. The order type is fixed to Registration, so this method never asks for any
            ' other order type. The last argument tells the constructor whether the caller's
            ' company is a commission-based reseller.
            Dim MD As New BusinessObjects.Hosting.TLDPriceInfo(TLDId, PaymentGroupId, CycleId, MPHeader.CompanyId, BusinessObjects.Hosting.Constants.DomainOrderTypes.Registration, BusinessObjects.BusinessObjectsExtension.IsCommissionBasedReseller(MPHeader.CompanyId))
            Try
                Dim Title As String = "GetTLDPrice: TLD price fetched successfully."
                Dim Details As String = "GetTLDPrice: TLD price fetched successfully. Parameters: " & "TLDId=" & TLDId & ", PaymentGroupId=" & PaymentGroupId & ", CycleId=" & CycleId & ", CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            ' The constructed object is returned as is. This method does not check whether the
            ' TLD, group and cycle combination matched anything.
            Return MD
        Else
            Try
                Dim Title As String = "GetTLDPrice: Error in getting TLD price. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "GetTLDPrice: Error in getting TLD price. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Categories are not scoped by company: GetCategories takes no arguments, so every validated
    ''' caller gets the same list. The caller's identity appears only in the audit Details.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get TLD Categories")>
    <SoapHeader("MPHeader")>
    Public Function GetTLDCategories() As BusinessObjects.Hosting.TLDCategories()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Any exception from GetCategories is not caught, so it ends the call before the audit
            ' write and travels to the client as a SOAP fault.
            Dim MD As BusinessObjects.Hosting.TLDCategories() = BusinessObjects.Hosting.TLDCategories.GetCategories().ToArray()
            Try
                Dim Title As String = "GetTLDCategories: TLD Categories fetched successfully."
                Dim Details As String = "GetTLDCategories: TLD Categories fetched successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return MD
        Else
            Try
                Dim Title As String = "GetTLDCategories: Error in getting TLD Categories. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "GetTLDCategories: Error in getting TLD Categories. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetTLDCategories: a purpose list with no company scope, audited
    ''' with the caller's identity and returned as an array.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get TLD Pruposes")>
    <SoapHeader("MPHeader")>
    Public Function GetTLDPurpose() As BusinessObjects.Hosting.TLDPurpose()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The purposes come from a call that takes no arguments, so the company id only
            ' decides what goes into the log, not what is returned.
            Dim MD As BusinessObjects.Hosting.TLDPurpose() = BusinessObjects.Hosting.TLDPurpose.GetPurposes().ToArray()
            Try
                Dim Title As String = "GetTLDPurpose: TLD Categories fetched successfully."
                Dim Details As String = "GetTLDPurpose: TLD Categories fetched successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return MD
        Else
            Try
                Dim Title As String = "GetTLDPurpose: Error in getting TLD Categories. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "GetTLDPurpose: Error in getting TLD Categories. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Returns the shared legal-type list. Like the other lookup methods, it has no hosting-enabled
    ''' check and lets query exceptions reach the client.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get TLD Legal Types")>
    <SoapHeader("MPHeader")>
    Public Function GetTLDLegalTypes() As BusinessObjects.Hosting.TLDLegalTypes()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' An empty legal-type list becomes an empty array, so clients should handle zero
            ' elements rather than Nothing.
            Dim MD As BusinessObjects.Hosting.TLDLegalTypes() = BusinessObjects.Hosting.TLDLegalTypes.GetLegalTypes().ToArray()
            Try
                Dim Title As String = "GetTLDLegalTypes: TLD Legal Types fetched successfully."
                Dim Details As String = "GetTLDLegalTypes: TLD Legal Types fetched successfully. Parameters: " & "CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return MD
        Else
            Try
                Dim Title As String = "GetTLDLegalTypes: Error in getting TLD Legal Types. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                Dim Details As String = "GetTLDLegalTypes: Error in getting TLD Legal Types. Parameters: " & "Reason=" & BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & " " & "Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.API, Utility.Constants.EventItem.API_SecurityError, Title, Details, Utility.Constants.ResponseType.Information, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.AuthenticationError.ToString & ", " & "Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

#End Region

End Class
