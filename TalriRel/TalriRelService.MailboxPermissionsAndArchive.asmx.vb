' Exposes SOAP operations that read or change a mailbox's FullAccess, SendAs and SendOnBehalf
' permissions, its database, its archive settings and its password, handing the real work to
' ExchangeManagement. Every operation follows one pattern: it checks that the MPHeader SOAP header
' arrived and that Validate() accepts the caller, and only then calls ExchangeManagement with the
' CompanyId taken from that header rather than from a parameter. Read operations write a success
' entry through SystemSettings.InsertAuditLog after fetching. Update operations pass AuditAccount
' to ExchangeManagement and return its ResponseArguments directly. A rejected caller gets a
' failure audit entry followed by an AuthenticationException.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports RendaVik.TalriRel.DBCore
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.BaseBO
Imports RendaVik.TalriRel.BusinessObjects.Hosting
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement.Extensions
Imports RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement
Imports RendaVik.O365
Imports RendaVik.O365.DataModels

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Public Web Methods"

    ''' <summary>
    ''' Public Web-Method to Get Mailbox FullAccess Options List
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox FullAccess Options List"), SoapHeader("MPHeader")>
    Public Function GetMailboxFullAccessOptionsList(ByVal OrganizationId As Integer, ByVal MailboxUPN As String) As String()
        ' AndAlso short-circuits, so Validate() runs only when the client actually sent the
        ' MPHeader header; with no header the bound field stays Nothing and the request falls
        ' straight into the rejection branch.
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' Uses the same ExchangeManagement helper as the send-options list, differing only in
            ' the label text and the trailing True flag; the company scope comes from the
            ' validated header, not from a method parameter.
            Dim resArgs As String() = ExchangeManagement.GetMailboxSendOptionsList(OrganizationId, MPHeader.CompanyId, MailboxUPN, "Get Mailbox FullAccess options list", True)
            ' The success entry is written only after the fetch returns; if ExchangeManagement
            ' throws, no entry is written and the exception travels on to the SOAP client.
            Try
                Dim EventTitle As String = "GetMailboxFullAccessOptionsList: Mailbox FullAccess Options are fetched successfully."
                ' The description records who called, using CompanyId, EmployeeId and UserName
                ' from the header; the organisation id and mailbox UPN are not included.
                Dim EventDescription As String = "GetMailboxFullAccessOptionsList: Mailbox FullAccess Options are fetched successfully. Parameters: CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                ' The empty Catch means a failing audit insert never changes the outcome, and the
                ' fetched array is still returned. Success entries pass 1 as the sixth argument,
                ' while rejection entries pass 2.
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 1, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return resArgs

        Else
            ' Logged before throwing, so every rejected call leaves an audit entry even though the
            ' caller only sees the exception.
            Try
                ' Title and description share the same text, and no header values are embedded, so
                ' nothing from a missing or rejected header reaches the log.
                Dim EventTitle As String = "GetMailboxFullAccessOptionsList: Error in getting mailbox FullAccess Options. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "GetMailboxFullAccessOptionsList: Error in getting mailbox FullAccess Options. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                ' The read operations pass 39 as the third argument in both branches, whereas the
                ' update operations further down use 5 in their rejection entries.
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' The message starts with the name of the InvalidCredentials response code; ASMX turns
            ' an exception thrown from a web method into a SOAP fault for the client.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    '''  Public Web-Method to get mailbox SendOnBehalf settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox SendOnBehalf settings"), SoapHeader("MPHeader")>
    Public Function GetMailboxSendOnBehalfSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String) As String()
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' Same flow as the FullAccess options list: fetch, log success, then return the array
            ' unchanged, including Nothing or an empty array if ExchangeManagement returns one.
            Dim resArgs As String() = ExchangeManagement.GetMailboxSendOnBehalfSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim EventTitle As String = "GetMailboxSendOnBehalfSettings: Mailbox SendOnBehalf settings are fetched successfully."
                Dim EventDescription As String = "GetMailboxSendOnBehalfSettings: Mailbox SendOnBehalf settings are fetched successfully. Parameters: CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 1, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Returned after the audit attempt, so audit latency is part of the response time but
            ' audit failures are not.
            Return resArgs

        Else
            Try
                Dim EventTitle As String = "GetMailboxSendOnBehalfSettings: Error in getting mailbox SendOnBehalf settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "GetMailboxSendOnBehalfSettings: Error in getting mailbox SendOnBehalf settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    '''  Public Web-Method to get mailbox SendAs settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox SendAs settings"), SoapHeader("MPHeader")>
    Public Function GetMailboxSendAsSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String) As String()
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' SendAs counterpart of the SendOnBehalf read above; the returned strings are passed
            ' through without filtering or sorting.
            Dim resArgs As String() = ExchangeManagement.GetMailboxSendAsSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim EventTitle As String = "GetMailboxSendAsSettings: Mailbox SendAs settings are fetched successfully."
                Dim EventDescription As String = "GetMailboxSendAsSettings: Mailbox SendAs settings are fetched successfully. Parameters: CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 1, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return resArgs

        Else
            Try
                Dim EventTitle As String = "GetMailboxSendAsSettings: Error in getting mailbox SendAs settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "GetMailboxSendAsSettings: Error in getting mailbox SendAs settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    '''  Public Web-Method to get mailbox FullAccess settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox FullAccess settings"), SoapHeader("MPHeader")>
    Public Function GetMailboxFullAccessSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String) As MailboxFullAccessSettings()
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' Keys are recipient identities and values become AutoMapiEnabled; flattening into an
            ' array of MailboxFullAccessSettings gives the SOAP response a shape the XML
            ' serializer can handle, which a Dictionary does not.
            Dim resArgs As Dictionary(Of String, Boolean) = ExchangeManagement.GetMailboxFullAccessSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Dim newList As New List(Of MailboxFullAccessSettings)
            ' Output order follows the dictionary's enumeration order. Example: {"recA": True,
            ' "recB": False} yields two items, recA with AutoMapiEnabled True and recB with False.
            ' An empty dictionary yields an empty array, and a Nothing result makes For Each raise
            ' NullReferenceException.
            For Each RecipientUPN As String In resArgs.Keys
                newList.Add(New MailboxFullAccessSettings() With {
                    .Recipient = RecipientUPN,
                    .AutoMapiEnabled = resArgs.Item(RecipientUPN)
                })
            Next
            ' Conversion finishes before logging, so a success entry means both the fetch and the
            ' mapping completed.
            Try
                Dim EventTitle As String = "GetMailboxFullAccessSettings: Mailbox FullAccess settings are fetched successfully."
                Dim EventDescription As String = "GetMailboxFullAccessSettings: Mailbox FullAccess settings are fetched successfully. Parameters: CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 1, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return newList.ToArray()

        Else
            Try
                Dim EventTitle As String = "GetMailboxFullAccessSettings: Error in getting mailbox FullAccess settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "GetMailboxFullAccessSettings: Error in getting mailbox FullAccess settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function


    ''' <summary>
    ''' Public Web-Method to update mailbox SendOnBehalf settings
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox SendOnBehalf settings"), SoapHeader("MPHeader")>
    Public Function SetMailboxSendOnBehalfSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String, ByVal OptionList As String()) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' No success entry is written here; AuditAccount is handed to ExchangeManagement, and
            ' whatever ResponseArguments it reports reaches the client unchanged.
            Return ExchangeManagement.SetMailboxSendOnBehalfSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, OptionList, AuditAccount)

        Else
            Try
                Dim EventTitle As String = "SetMailboxSendOnBehalfSettings: Error in updating mailbox SendOnBehalf settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "SetMailboxSendOnBehalfSettings: Error in updating mailbox SendOnBehalf settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                ' Update rejections log with 5 as the third argument, unlike the 39 used by the
                ' read operations.
                SystemSettings.InsertAuditLog(Date.Now, 5, 5, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mailbox SendAs settings
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox SendAs settings"), SoapHeader("MPHeader")>
    Public Function SetMailboxSendAsSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String, ByVal OptionList As String()) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' OptionList is forwarded exactly as received; unlike the FullAccess update, no
            ' dictionary is built, so duplicates and Nothing entries reach ExchangeManagement as
            ' given.
            Return ExchangeManagement.SetMailboxSendAsSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, OptionList, AuditAccount)

        Else
            Try
                Dim EventTitle As String = "SetMailboxSendAsSettings: Error in updating mailbox SendAs settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "SetMailboxSendAsSettings: Error in updating mailbox SendAs settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 5, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    '''  Public Web-Method to update mailbox FullAccess settings
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox FullAccess settings"), SoapHeader("MPHeader")>
    Public Function SetMailboxFullAccessSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String, ByVal OptionList As String()) As ResponseArguments
        ' The dictionary is built only after the guard passes, so a rejected call never touches
        ' OptionList.
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' ExchangeManagement takes FullAccess recipients as a map from recipient to flag, so
            ' the plain string list is converted here.
            Dim resList As New Dictionary(Of String, Boolean)
            ' A Nothing OptionList makes For Each raise NullReferenceException before
            ' ExchangeManagement is called; an empty list produces an empty dictionary that is
            ' still forwarded.
            For Each rec As String In OptionList
                ' The indexer overwrites instead of adding, so duplicates collapse:
                ' ["recA","recB","recA"] becomes two keys, both True. Every entry is set to True,
                ' so this method cannot request False for any recipient. A Nothing element raises
                ' ArgumentNullException, because Dictionary keys cannot be Nothing.
                resList(rec) = True
            Next
            ' ResponseArguments from ExchangeManagement is returned directly, with no success
            ' audit entry written in this method.
            Return ExchangeManagement.SetMailboxFullAccessSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, resList, AuditAccount)

        Else
            Try
                Dim EventTitle As String = "SetMailboxFullAccessSettings: Error in updating mailbox FullAccess settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "SetMailboxFullAccessSettings: Error in updating mailbox FullAccess settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 5, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update Mailbox Password
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update Mailbox Password"), SoapHeader("MPHeader")>
    Public Function UpdateMailboxPassword(ByVal OrganizationId As Integer, ByVal MailboxUPN As String, ByVal Password As String) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' The password goes to ExchangeManagement exactly as received; this method makes no
            ' length or format check, and the value never appears in the rejection entry below.
            Return ExchangeManagement.UpdateMailboxPassword(OrganizationId, MPHeader.CompanyId, MailboxUPN, Password, AuditAccount)

        Else
            Try
                Dim EventTitle As String = "UpdateMailboxPassword: Error in updating mailbox Password. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "UpdateMailboxPassword: Error in updating mailbox Password. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                ' The rejection entry names the operation only, so neither the mailbox nor the
                ' attempted password is recorded.
                SystemSettings.InsertAuditLog(Date.Now, 5, 5, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    '''  Public Web-Method to Get Mailbox Database 
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox Database"), SoapHeader("MPHeader")>
    Public Function GetMailboxDatabase(ByVal OrganizationId As Integer, ByVal MailboxUPN As String) As String
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' Returns a single string rather than an array; whatever ExchangeManagement returns,
            ' including Nothing, is passed through after the success entry is attempted.
            Dim resArgs As String = ExchangeManagement.GetMailboxDatabase(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim EventTitle As String = "GetMailboxDatabase: Mailbox Database is fetched successfully."
                Dim EventDescription As String = "GetMailboxDatabase: Mailbox Database is fetched successfully. Parameters: CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                ' As with the other reads, a failed insert is swallowed and the database name is
                ' still returned.
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 1, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return resArgs

        Else
            Try
                Dim EventTitle As String = "GetMailboxDatabase: Error in getting mailbox Database. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "GetMailboxDatabase: Error in getting mailbox Database. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mailbox database
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox database"), SoapHeader("MPHeader")>
    Public Function SetMailboxDatabase(ByVal OrganizationId As Integer, ByVal MailboxUPN As String, ByVal DatabaseName As String, ByVal SkipCorruptedMessages As Boolean, ByVal NumberOfMessagesToSkip As Integer) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' SkipCorruptedMessages and NumberOfMessagesToSkip are forwarded unchanged; no range
            ' check is applied here, so a zero or negative count reaches ExchangeManagement as
            ' given.
            Return ExchangeManagement.SetMailboxDatabase(OrganizationId, MPHeader.CompanyId, MailboxUPN, DatabaseName, SkipCorruptedMessages, NumberOfMessagesToSkip, AuditAccount)

        Else
            Try
                Dim EventTitle As String = "SetMailboxDatabase: Error in updating mailbox database. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "SetMailboxDatabase: Error in updating mailbox database. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 5, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Thrown after the rejection entry, so the database change is never attempted for an
            ' unvalidated caller.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    '''  Public Web-Method to Get Mailbox Archive Settings
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Mailbox Archive Settings"), SoapHeader("MPHeader")>
    Public Function GetMailboxArchiveSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String) As ExchangeManagement.ArchiveSettings
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' The ArchiveSettings object from ExchangeManagement becomes the SOAP result, so its
            ' public members define what the client receives.
            Dim resArgs As ExchangeManagement.ArchiveSettings = ExchangeManagement.GetMailboxArchiveSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN)
            Try
                Dim EventTitle As String = "GetMailboxArchiveSettings: Mailbox Archive Settings is fetched successfully."
                Dim EventDescription As String = "GetMailboxArchiveSettings: Mailbox Archive Settings is fetched successfully. Parameters: CompanyId=" + CStr(MPHeader.CompanyId) + ", EmployeeId=" + CStr(MPHeader.EmployeeId) + ", APIUserName=" + MPHeader.UserName
                ' The description carries only caller identity from the header; none of the
                ' archive values are written to the log.
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 1, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            Return resArgs

        Else
            Try
                Dim EventTitle As String = "GetMailboxArchiveSettings: Error in getting mailbox Archive Settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "GetMailboxArchiveSettings: Error in getting mailbox Archive Settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(Date.Now, 5, 39, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Same rejection path as the other reads: log with 2 as the sixth argument, then throw
            ' so that no settings object is returned.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

    ''' <summary>
    ''' Public Web-Method to update mailbox archive settings
    ''' </summary>
    ''' <returns>ResponseArguments</returns>
    <WebMethod(EnableSession:=True, Description:=" Public Web-Method to update mailbox archive settings"), SoapHeader("MPHeader")>
    Public Function SetMailboxArchiveSettings(ByVal OrganizationId As Integer, ByVal MailboxUPN As String, ByVal ASettings As ExchangeManagement.ArchiveSettings) As ResponseArguments
        If MPHeader IsNot Nothing AndAlso Validate() Then

            ' ASettings is deserialised from the request into the same ArchiveSettings type that
            ' GetMailboxArchiveSettings returns, so a client can read, modify and send it back; it
            ' is forwarded here without validation.
            Return ExchangeManagement.SetMailboxArchiveSettings(OrganizationId, MPHeader.CompanyId, MailboxUPN, ASettings, AuditAccount)

        Else
            Try
                Dim EventTitle As String = "SetMailboxArchiveSettings: Error in updating mailbox archive settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                Dim EventDescription As String = "SetMailboxArchiveSettings: Error in updating mailbox archive settings. Parameters: Reason=" + BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + " Invalid API credentials or client IP or API status is disabled."
                ' Logged with the update operations' third argument of 5, keeping archive changes
                ' grouped with the other update rejections.
                SystemSettings.InsertAuditLog(Date.Now, 5, 5, EventTitle, EventDescription, 2, AuditAccount, Nothing)
            Catch ex As Exception
            End Try
            ' Ends every unvalidated update the same way as the reads, so a client must handle a
            ' SOAP fault rather than a ResponseArguments object on bad credentials.
            Throw New AuthenticationException(BusinessObjects.Constants.ResponseCodes.InvalidCredentials.ToString + ", Invalid API credentials or client IP or API status is disabled.")
        End If
    End Function

#End Region

End Class
