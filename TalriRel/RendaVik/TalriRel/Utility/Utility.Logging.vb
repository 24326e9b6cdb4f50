Imports System.IO
Imports System.Net
Imports System.Web.Services.Protocols
Imports Newtonsoft.Json

Namespace RendaVik.TalriRel.Utility

    Partial Public Module Utility

#Region "Logging"
        Private ReadOnly LogLock As New Object()
        ''' <summary>
        ''' ex.Data key under which the text of a failed web response is kept once read: the
        ''' response stream can be read only once, and both GetServerError and GetErrorDetails
        ''' want it.
        ''' </summary>
        Private Const ServerResponseKey As String = "ServerResponse"
        ''' <summary>
        ''' At most this much of a server's error page is kept.
        ''' </summary>
        Private Const MaxServerResponseLength As Integer = 2000
        Private Const DefaultLogFileName As String = "TalriRel.log"

        ''' <summary>
        ''' Appends one line to a log file:
        ''' "2026-01-31 14:05:09.123  SubmitWHMCSOrder  employee=12  token=4e1b9f2c  message", followed
        ''' by the error details when ex is given and by data (text, or JSON for an object).
        ''' Nothing is written when writeEntry is False: callers pass IsExtendedLoggingEnabled() or a
        ''' debug flag there. The file's folder is created when missing; a Windows path naming a
        ''' drive ("C:\...") that this machine does not have is written into GetLogFolder() under the
        ''' same file name, and an entry with no file name goes to TalriRel.log there. Logging never
        ''' throws: a failure to write is reported to the trace listeners and the caller goes on.
        ''' </summary>
        ''' <param name="logFile">Full path of the log file.</param>
        ''' <param name="authToken">The caller's API token.</param>
        ''' <param name="employeeId">The employee acting, if any.</param>
        ''' <param name="source">What is logging: the web method or operation.</param>
        ''' <param name="ex">An error to describe after the message.</param>
        ''' <param name="data">Extra data to write after the message.</param>
        ''' <param name="message">The text of the entry.</param>
        ''' <param name="writeEntry">False to skip the entry.</param>
        Public Sub LogEvent(ByVal logFile As String, ByVal authToken As Object, ByVal employeeId As Object, ByVal source As String,
                            Optional ByVal ex As Exception = Nothing, Optional ByVal data As Object = Nothing,
                            Optional ByVal message As String = "", Optional ByVal writeEntry As Boolean = True)
            If Not writeEntry Then Return
            Try
                Dim entry As New StringBuilder()
                entry.Append(Date.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture))
                entry.Append(vbTab).Append(source)
                If Not IsNothingOrEmpty(employeeId) Then entry.Append(vbTab).Append("employee=").Append(CStr(employeeId))
                If Not IsNothingOrEmpty(authToken) Then entry.Append(vbTab).Append("token=").Append(CStr(authToken))
                entry.Append(vbTab).Append(message)
                If data IsNot Nothing Then
                    entry.Append(vbTab).Append(If(TypeOf data Is String, CStr(data), JsonConvert.SerializeObject(data)))
                End If
                If ex IsNot Nothing Then entry.Append(Environment.NewLine).Append(GetErrorDetails(ex))
                entry.Append(Environment.NewLine)

                Dim file As String = LogFilePath(logFile)
                SyncLock LogLock
                    Directory.CreateDirectory(Path.GetDirectoryName(file))
                    IO.File.AppendAllText(file, entry.ToString(), Encoding.UTF8)
                End SyncLock
            Catch writeError As Exception
                Diagnostics.Trace.TraceError("LogEvent could not write to '{0}': {1}", logFile, writeError.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Everything known about an error, for logs: type, message and stack trace of the error
        ''' and of each inner error, and the text a remote server answered with, if any.
        ''' </summary>
        Public Function GetErrorDetails(ByVal ex As Exception) As String
            If ex Is Nothing Then Return String.Empty
            Dim details As New StringBuilder(ex.ToString())
            Dim response As String = ServerResponseText(ex)
            If Not String.IsNullOrEmpty(response) Then details.Append(Environment.NewLine).Append("Server response: ").Append(response)
            Return details.ToString()
        End Function

        ''' <summary>
        ''' The error as the remote server reported it, for showing to users: for a failed web
        ''' request the HTTP status and the text of the server's answer (markup removed), for a SOAP
        ''' fault the fault text; otherwise the error's own message.
        ''' </summary>
        Public Function GetServerError(ByVal ex As Exception) As String
            If ex Is Nothing Then Return String.Empty
            Dim current As Exception = ex
            While current IsNot Nothing
                Dim webError As WebException = TryCast(current, WebException)
                If webError IsNot Nothing Then
                    Dim httpResponse As HttpWebResponse = TryCast(webError.Response, HttpWebResponse)
                    Dim status As String = If(httpResponse Is Nothing, webError.Status.ToString(), CInt(httpResponse.StatusCode) & " " & httpResponse.StatusDescription)
                    Dim response As String = ServerResponseText(webError)
                    Return If(String.IsNullOrEmpty(response), status & ": " & webError.Message, status & ": " & response)
                End If
                If TypeOf current Is SoapException Then Return SoapFaultText(current.Message)
                current = current.InnerException
            End While
            Return ex.Message
        End Function

        ''' <summary>
        ''' The text of the first failed web response in the error chain, read once and kept in
        ''' that error's Data; "" when there is none.
        ''' </summary>
        Private Function ServerResponseText(ByVal ex As Exception) As String
            Dim current As Exception = ex
            While current IsNot Nothing
                Dim webError As WebException = TryCast(current, WebException)
                If webError IsNot Nothing AndAlso webError.Response IsNot Nothing Then
                    If Not webError.Data.Contains(ServerResponseKey) Then webError.Data(ServerResponseKey) = ReadResponse(webError.Response)
                    Return CStr(webError.Data(ServerResponseKey))
                End If
                current = current.InnerException
            End While
            Return String.Empty
        End Function

        Private Function ReadResponse(ByVal response As WebResponse) As String
            Try
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim text As String = MarkupPattern.Replace(reader.ReadToEnd(), " ")
                    text = Regex.Replace(HttpUtility.HtmlDecode(text), "\s+", " ").Trim()
                    If text.Length > MaxServerResponseLength Then text = text.Substring(0, MaxServerResponseLength)
                    Return text
                End Using
            Catch readError As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' A SOAP fault's message without the framework's wrapping ("Server was unable to process
        ''' request. ---> ...") and without the server-side stack trace.
        ''' </summary>
        Private Function SoapFaultText(ByVal message As String) As String
            Dim text As String = message
            Dim wrapped As Integer = text.LastIndexOf("--->", StringComparison.Ordinal)
            If wrapped >= 0 Then text = text.Substring(wrapped + 4)
            Dim stackAt As Integer = text.IndexOf(Environment.NewLine & "   at ", StringComparison.Ordinal)
            If stackAt >= 0 Then text = text.Substring(0, stackAt)
            Dim typeEnd As Integer = text.IndexOf(": ", StringComparison.Ordinal)
            If typeEnd > 0 AndAlso text.Substring(0, typeEnd).Trim().EndsWith("Exception") Then text = text.Substring(typeEnd + 2)
            Return text.Trim()
        End Function

        ''' <summary>
        ''' The log file to write: backslashes made local, and a path on a Windows drive moved into
        ''' the log folder when this machine has no such drive. Without a name the entry goes to
        ''' TalriRel.log in the log folder.
        ''' </summary>
        Private Function LogFilePath(ByVal logFile As String) As String
            If String.IsNullOrWhiteSpace(logFile) Then Return Path.Combine(GetLogFolder(), DefaultLogFileName)
            Dim file As String = ToLocalPath(logFile)
            If Path.DirectorySeparatorChar <> "\"c AndAlso Regex.IsMatch(file, "^[A-Za-z]:/") Then
                file = Path.Combine(GetLogFolder(), Path.GetFileName(file))
            End If
            Return Path.GetFullPath(file)
        End Function

        Private Function IsNothingOrEmpty(ByVal value As Object) As Boolean
            Return value Is Nothing OrElse TypeOf value Is DBNull OrElse CStr(value).Length = 0
        End Function

#End Region

    End Module

End Namespace
