Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports RendaVik.TalriRel.BusinessObjects
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.DataModels
Imports Newtonsoft.Json


    Partial Public Class TalriRelService
        Inherits System.Web.Services.WebService

#Region "Exchange Management"

        ''' <summary>
        ''' This method and every one after it follow the same shape: header check, then the
        ''' business call, then a best-effort audit entry, or on failure an error audit entry and a
        ''' thrown AuthenticationException.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of organizations")>
        <SoapHeader("MPHeader")>
        Public Function GetExchangeOrganizations(ByVal HostingId As Integer) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeOrganization()
            ' AndAlso short-circuits, so Validate() runs only when a header is present. Every
            ' later use of MPHeader in this branch depends on that check having passed.
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' The fetch sits outside the Try. If it throws, no audit entry is written and the
                ' exception reaches the caller as is.
                Dim ExchangeOrganizations As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeOrganization() = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetExchangeOrganizations(HostingId, MPHeader.CompanyId).ToArray()
                ' Audit errors are swallowed so a logging failure never turns a completed fetch
                ' into a failed call. An audit entry can therefore be silently missing.
                Try
                    ' The success Subject has no Parameters part. The header values go only into
                    ' Details, so a view that shows subjects alone cannot tell one caller from
                    ' another.
                    Dim Subject As String = "GetExchangeOrganizations: List of all organizations of current subscription fetched successfully."
                    ' The Details example reads "...Parameters: CompanyId=12, EmployeeId=5,
                    ' APIUserName=api1". Here the header is known to be non-null, so its values
                    ' can be read.
                    Dim Details As String = "GetExchangeOrganizations: List of all organizations of current subscription fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    ' Date.Now records the server's local time, not UTC.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Hosting, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Info, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The array is fully built before the audit Try runs, so neither a successful nor
                ' a failed audit write can change what the caller receives.
                Return ExchangeOrganizations
            Else
                ' The audit write has to come before the Throw, since nothing after it in this
                ' method runs. It is wrapped so a logging error cannot replace the
                ' AuthenticationException.
                Try
                    ' The failure message leaves out CompanyId, EmployeeId and UserName because
                    ' MPHeader can be Nothing on this path, and reading it would throw before the
                    ' audit entry is written.
                    Dim Subject As String = "GetExchangeOrganizations: Error in getting List of all organizations of current subscription. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    ' Subject and Details hold the same text on this path, since there is no
                    ' header data to add to Details.
                    Dim Details As String = "GetExchangeOrganizations: Error in getting List of all organizations of current subscription. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' Both entries use the Hosting group and the GetHostingId item, so
                    ' ResponseType.Error here, against Info on the success path, is what separates
                    ' a rejection from a completed fetch. Every InsertAuditLog call in this file
                    ' passes Nothing as its last argument.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Hosting, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' ASMX reports an unhandled exception to the client as a SOAP fault. The message
                ' starts with the response code name so callers can match on it.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Authentication failures are logged under the Exchange event group.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to add exchange organization")>
        <SoapHeader("MPHeader")>
        Public Function AddExchangeOrganization(ByVal ExOrg As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeOrganization, ByVal HostingId As Integer) As BusinessObjects.ResponseArguments
            ' The business call's ResponseArguments are returned unchanged, so the code, status
            ' and message the caller sees on this path come entirely from that layer, not from
            ' this method.
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' Success is not audited here. Me.AuditAccount is handed to the business call
                ' instead, and any exception it raises goes straight to the caller.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.AddExchangeOrganization(ExOrg, HostingId, MPHeader.CompanyId, Me.AuditAccount)
            Else
                ' This branch is reached both when no header was sent and when Validate returns
                ' False. Neither the log entry nor the exception distinguishes the two cases.
                Try
                    ' The Reason joins the code name and the fixed text with a space, e.g.
                    ' "Reason=Authorization_Failure Invalid API credentials...", while the thrown
                    ' message below joins them with a comma.
                    Dim Subject As String = "AddExchangeOrganization: Error in adding exchange organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    ' Details is the same string as Subject, so the two columns carry no different
                    ' information for this entry.
                    Dim Details As String = "AddExchangeOrganization: Error in adding exchange organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' GetExchangeOrganizations logs under the Hosting group, but this rejection is
                    ' filed under the Exchange group with its own AddExchangeOrganization item.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.AddExchangeOrganization, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The caller receives, for example, "Authorization_Failure, Invalid API
                ' credentials or client IP or API status is disabled.", with nothing in it that
                ' names the method that refused the request.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Authentication failures are logged under the Hosting event group.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove Exchange organization")>
        <SoapHeader("MPHeader")>
        Public Function RemoveExchangeOrganization(ByVal OrganizationId As Integer) As BusinessObjects.ResponseArguments
            ' Once validation passes, nothing here checks that OrganizationId belongs to the
            ' header's company. Both values go to the business call, and any such scoping happens
            ' there.
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' The argument order here is CompanyId first, then OrganizationId.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.RemoveExchangeOrganization(MPHeader.CompanyId, OrganizationId, Me.AuditAccount)
            Else
                ' A rejected request produces no ResponseArguments at all, even though this method
                ' returns that type. The caller sees only the exception thrown after this block.
                Try
                    ' Subject and Details are built identically. Only the method prefix and action
                    ' text differ from the other rejection entries in this file.
                    Dim Subject As String = "RemoveExchangeOrganization: Error in removing exchange organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "RemoveExchangeOrganization: Error in removing exchange organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' The item matches this method, but the group is Hosting. RemoveExchangeDomain
                    ' files its rejections under Exchange with this same item, so filtering by
                    ' item alone mixes the two.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Hosting, Utility.Constants.EventItem.RemoveExchangeOrganization, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The message text is the same for every rejection in this file, so callers can
                ' only match on the Authorization_Failure prefix, not on wording specific to a
                ' method.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns one organization's domains as an array and audits a successful fetch as Info. A
        ''' rejected header logs an Error entry and throws.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of organization domains")>
        <SoapHeader("MPHeader")>
        Public Function GetExchangeDomains(ByVal OrganizationId As Integer) As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeDomain()
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' The company id always comes from the authenticated header, while OrganizationId
                ' is supplied by the caller. The two are passed together so the business layer
                ' receives both.
                Dim ExchangeDomains As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeDomain() = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetExchangeDomains(OrganizationId, MPHeader.CompanyId).ToArray()
                ' The audit Try starts only after the domains are in hand. A fetch that throws
                ' skips the success entry and leaves no audit trace from this method.
                Try
                    Dim Subject As String = "GetExchangeDomains: List of all domains of current organization fetched successfully."
                    ' Details records the caller's ids but not OrganizationId, so the entry does
                    ' not show which organization's domains were read.
                    Dim Details As String = "GetExchangeDomains: List of all domains of current organization fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    ' This is the same GetHostingId item that the organization list and the
                    ' mailbox lists use. Only the group and the subject text tell these reads
                    ' apart.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Info, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' An organization with no domains comes back as an empty array, not an exception,
                ' because ToArray of an empty sequence yields zero elements.
                Return ExchangeDomains
            Else
                Try
                    Dim Subject As String = "GetExchangeDomains: Error in getting List of all domains of current organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "GetExchangeDomains: Error in getting List of all domains of current organization. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' The rejection entry uses the same Exchange group and GetHostingId item as
                    ' the success entry above. Only ResponseType differs.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' For rejected calls execution ends here with no return value, and the SOAP fault
                ' takes the place of the domain array.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Creates a domain by passing ExDomain, the header's CompanyId and AuditAccount to the
        ''' business layer. The last two arguments are fixed at False and an empty string, so
        ''' callers of this web method cannot set them.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to add exchange domain")>
        <SoapHeader("MPHeader")>
        Public Function AddExchangeDomain(ByVal ExDomain As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeDomain) As BusinessObjects.ResponseArguments
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' Same pattern as AddExchangeOrganization: there is no success audit here, and
                ' exceptions from the add propagate unhandled.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.AddExchangeDomain(ExDomain, MPHeader.CompanyId, AuditAccount, False, "")
            Else
                Try
                    Dim Subject As String = "AddExchangeDomain: Error in adding domain. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "AddExchangeDomain: Error in adding domain. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' Domain-add rejections reuse the AddExchangeOrganization item. In the
                    ' Exchange group they sit alongside organization-add rejections and are told
                    ' apart only by the subject prefix.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.AddExchangeOrganization, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Reached only after the rejection entry has been attempted, so every refused
                ' domain add has tried to leave one Error entry.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Marks the given domain as the default by forwarding it with the header's CompanyId and
        ''' AuditAccount. The returned ResponseArguments come straight from the business layer.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to set Exchange domain as Default")>
        <SoapHeader("MPHeader")>
        Public Function SetExchangeDomainAsDefault(ByVal ExDomain As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeDomain) As BusinessObjects.ResponseArguments
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' ExDomain is passed through exactly as received, together with the header's
                ' CompanyId.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.SetExchangeDomainAsDefault(ExDomain, MPHeader.CompanyId, AuditAccount)
            Else
                Try
                    Dim Subject As String = "SetExchangeDomainAsDefault: Error in setting domain as Default. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "SetExchangeDomainAsDefault: Error in setting domain as Default. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' EditExchangeOrganization is the item for both this method and
                    ' UpdateExchangeDomainType, so rejections of those two calls share one item.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.EditExchangeOrganization, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Thrown outside the audit Try, so it reaches the caller even when the log insert
                ' above failed.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Changes a domain's type. RequireTLS arrives as a separate parameter, not as part of
        ''' ExDomain.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update Exchange domain type")>
        <SoapHeader("MPHeader")>
        Public Function UpdateExchangeDomainType(ByVal ExDomain As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeDomain, ByVal RequireTLS As Boolean) As BusinessObjects.ResponseArguments
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' RequireTLS is forwarded unchanged alongside the domain.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.UpdateExchangeDomainType(ExDomain, MPHeader.CompanyId, AuditAccount, RequireTLS)
            Else
                Try
                    Dim Subject As String = "UpdateExchangeDomainType: Error in updating domain. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "UpdateExchangeDomainType: Error in updating domain. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' This uses the same group and item as SetExchangeDomainAsDefault. Only the
                    ' subject prefix UpdateExchangeDomainType separates the two in the log.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.EditExchangeOrganization, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Removes the given domain. Like the other write methods here, it writes no success audit
        ''' entry of its own and passes AuditAccount to the business call.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to remove Exchange domain")>
        <SoapHeader("MPHeader")>
        Public Function RemoveExchangeDomain(ByVal ExDomain As BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.ExchangeDomain) As BusinessObjects.ResponseArguments
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' ExDomain is passed through exactly as received, together with the header's
                ' CompanyId.
                Return BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.RemoveExchangeDomain(ExDomain, MPHeader.CompanyId, AuditAccount)
            Else
                Try
                    Dim Subject As String = "RemoveExchangeDomain: Error in removing domain. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "RemoveExchangeDomain: Error in removing domain. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' The item is RemoveExchangeOrganization even though a domain is being
                    ' removed, and the group is Exchange. RemoveExchangeOrganization itself logs
                    ' under Hosting.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.Exchange, Utility.Constants.EventItem.RemoveExchangeOrganization, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The same exception type and message as the organization removal, so a client
                ' cannot tell from the fault which removal was refused.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns mailbox language names as plain strings. This method and the three mailbox list
        ''' methods after it share one shape and one audit group.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of mailbox languages")>
        <SoapHeader("MPHeader")>
        Public Function GetMailboxLanguages() As String()
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' No company or organization id is passed, so every authenticated caller gets the
                ' same list.
                Dim MailboxLanguages As String() = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailboxLanguages()
                Try
                    Dim Subject As String = "GetMailboxLanguages: List of all mailbox languages fetched successfully."
                    ' The success entry still records CompanyId and EmployeeId, although neither
                    ' took part in fetching this list. Here they only show who asked.
                    Dim Details As String = "GetMailboxLanguages: List of all mailbox languages fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    ' The MailboxLanguage group is used for languages, time zones, types and
                    ' databases alike. In the log these four reads are told apart only by their
                    ' subject prefix.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Info, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' The array from the business layer is returned without being changed here.
                Return MailboxLanguages
            Else
                Try
                    Dim Subject As String = "GetMailboxLanguages: Error in getting List of all mailbox languages. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "GetMailboxLanguages: Error in getting List of all mailbox languages. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' A rejected lookup of this list, which is the same for every caller, still throws
                ' instead of returning an empty array. Clients must handle the fault even for
                ' read-only calls.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns mailbox time zone names, with the same flow and audit group as
        ''' GetMailboxLanguages.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of mailbox time zones")>
        <SoapHeader("MPHeader")>
        Public Function GetMailboxTimeZones() As String()
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' No company or organization id is passed, so every authenticated caller gets the
                ' same list.
                Dim MailboxTimeZones As String() = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailboxTimeZones()
                Try
                    Dim Subject As String = "GetMailboxTimeZones: List of all mailbox time zones fetched successfully."
                    Dim Details As String = "GetMailboxTimeZones: List of all mailbox time zones fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    ' Filed under MailboxLanguage with the GetHostingId item. There is no separate
                    ' group for time zones.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Info, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Return MailboxTimeZones
            Else
                Try
                    Dim Subject As String = "GetMailboxTimeZones: Error in getting List of all mailbox time zones. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "GetMailboxTimeZones: Error in getting List of all mailbox time zones. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Same rejection path as the language list: an Error entry under MailboxLanguage
                ' and then the Authorization_Failure exception.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns mailbox type names, with the same flow, group and item as the two lists above.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of mailbox types")>
        <SoapHeader("MPHeader")>
        Public Function GetMailboxTypes() As String()
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' No company or organization id is passed, so every authenticated caller gets the
                ' same list.
                Dim MailboxTypes As String() = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetMailboxTypes()
                Try
                    Dim Subject As String = "GetMailboxTypes: List of all mailbox types fetched successfully."
                    Dim Details As String = "GetMailboxTypes: List of all mailbox types fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    ' Info entries from the languages, time zones and types lists land in the same
                    ' group and item, so counting entries by item does not separate them.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Info, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Returned as received from the business layer, like the other two lists that are
                ' the same for every caller.
                Return MailboxTypes
            Else
                Try
                    Dim Subject As String = "GetMailboxTypes: Error in getting List of all mailbox types. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "GetMailboxTypes: Error in getting List of all mailbox types. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

        ''' <summary>
        ''' Returns mailbox database names for one organization by calling
        ''' GetAvailableMailboxDatabases with the caller's OrganizationId and the header's
        ''' CompanyId.
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of mailbox databases")>
        <SoapHeader("MPHeader")>
        Public Function GetMailboxDatabases(ByVal OrganizationId As Integer) As String()
            If Not (MPHeader Is Nothing) AndAlso Validate() Then
                ' This is the only mailbox list that depends on the caller. It is scoped by
                ' OrganizationId and the header's CompanyId.
                Dim MailboxDatabases As String() = BusinessObjects.Hosting.ServiceMangement.ExchangeManagement.GetAvailableMailboxDatabases(OrganizationId, MPHeader.CompanyId)
                Try
                    ' The subject says the databases were fetched successfully even when the array
                    ' is empty. It does not record how many entries came back.
                    Dim Subject As String = "GetMailboxDatabases: List of all mailbox databases fetched successfully."
                    ' As with the domain list, Details leaves out OrganizationId, so the entry
                    ' does not show which organization's databases were listed.
                    Dim Details As String = "GetMailboxDatabases: List of all mailbox databases fetched successfully. Parameters: CompanyId=" & MPHeader.CompanyId & ", EmployeeId=" & MPHeader.EmployeeId & ", APIUserName=" & MPHeader.UserName

                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Info, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                Return MailboxDatabases
            Else
                Try
                    Dim Subject As String = "GetMailboxDatabases: Error in getting List of all mailbox databases. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."
                    Dim Details As String = "GetMailboxDatabases: Error in getting List of all mailbox databases. Parameters: Reason=" & BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & " Invalid API credentials or client IP or API status is disabled."

                    ' This entry uses the MailboxLanguage group and GetHostingId item, even though
                    ' this list depends on the caller's organization.
                    SystemSettings.InsertAuditLog(Date.Now, Utility.Constants.EventGroup.MailboxLanguage, Utility.Constants.EventItem.GetHostingId, Subject, Details, Utility.Constants.ResponseType.Error, Me.AuditAccount, Nothing)
                Catch ex As Exception

                End Try
                ' Like every read in this region, the rejected path ends in the same
                ' Authorization_Failure exception and leaves nothing to return.
                Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.Authorization_Failure.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
            End If
        End Function

#End Region

    End Class
