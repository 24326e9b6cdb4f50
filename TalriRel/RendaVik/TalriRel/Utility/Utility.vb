Imports System.IO
Imports System.Web.Hosting
Imports RendaVik.TalriRel.Utility.Extensions

Namespace RendaVik.TalriRel.Utility

    ''' <summary>
    ''' The panel's general helpers. A module, so its members are reached as Utility.X through the
    ''' RendaVik.TalriRel.Utility namespace, as Utility.Utility.X, and unqualified where that
    ''' namespace is imported. This part holds the product's version facts, the settings read from
    ''' web.config, the application's folders and base URL and the panel "registry"; the other
    ''' parts (Utility.*.vb) hold logging, security, billing arithmetic, data files and page helpers.
    ''' Every setting is an appSettings key of web.config; a missing key falls back to a value that
    ''' works on a fresh installation.
    ''' </summary>
    Partial Public Module Utility

#Region "Version"
        ''' <summary>
        ''' The build number. The database records the version it was made for as this number
        ''' without dots, and a session refuses to start when the two differ.
        ''' </summary>
        Private Const BuildNumber As String = "8.5.1520"
        ''' <summary>
        ''' The version as shown to users, "v" and the major.minor number.
        ''' </summary>
        Private Const VersionName As String = "v 8.5"
        ''' <summary>
        ''' The hotfix level of this build, shown after the version and appended to the product
        ''' version string that tags cached content.
        ''' </summary>
        Private Const HotfixName As String = "HF1"

        Public Function CoreBuild() As String
            Return BuildNumber
        End Function

        Public Function CoreVersion() As String
            Return VersionName
        End Function

        Public Function HFVersion() As String
            Return HotfixName
        End Function

        ''' <summary>
        ''' The edition this build is.
        ''' </summary>
        Public ReadOnly Property CoreProduct As Core.Product
            Get
                Return Core.Product.MivimexP1
            End Get
        End Property
#End Region

#Region "Settings"
        ''' <summary>
        ''' appSettings "OnlineDemoMode": True on the public demonstration panel, which hides the
        ''' modules that would touch real servers. Default False.
        ''' </summary>
        Public Function OnlineDemoMode() As Boolean
            Return SettingFlag("OnlineDemoMode", False)
        End Function

        ''' <summary>
        ''' appSettings "HEEInstallationMode": True for a full installation, False for the trial
        ''' panel, which hides the provider's Exchange and SharePoint server groups. Default True.
        ''' </summary>
        Public Function GetHEEInstallationMode() As Boolean
            Return SettingFlag("HEEInstallationMode", True)
        End Function

        ''' <summary>
        ''' appSettings "ExtendedLogging": whether the detailed (step by step) LogEvent entries are
        ''' written. Default False.
        ''' </summary>
        Public Function IsExtendedLoggingEnabled() As Boolean
            Return SettingFlag("ExtendedLogging", False)
        End Function

        ''' <summary>
        ''' The trimmed appSettings value, or Nothing when the key is missing or blank.
        ''' </summary>
        Private Function Setting(ByVal key As String) As String
            Dim value As String = ConfigurationManager.AppSettings(key)
            If String.IsNullOrWhiteSpace(value) Then Return Nothing
            Return value.Trim()
        End Function

        Private Function SettingFlag(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
            Dim value As String = Setting(key)
            If value Is Nothing Then Return defaultValue
            Return value.ToBoolean()
        End Function
#End Region

#Region "Folders and URLs"
        ''' <summary>
        ''' The application's physical folder, ending with a directory separator so callers can
        ''' append "Cache\Temp\..." directly. Outside a web host it is the running program's folder.
        ''' </summary>
        Public Function GetBaseFolderPath() As String
            Dim folder As String = Nothing
            If HostingEnvironment.IsHosted Then folder = HostingEnvironment.ApplicationPhysicalPath
            If String.IsNullOrEmpty(folder) Then folder = AppDomain.CurrentDomain.BaseDirectory
            Return WithTrailingSeparator(folder)
        End Function

        ''' <summary>
        ''' appSettings "LogFolder" (absolute, "~/..." or relative to the application folder), by
        ''' default App_Data/Logs. The folder is created when missing; when it cannot be, the path
        ''' is still returned (services build their log file names from it when they start) and
        ''' the failure is reported to the trace listeners. No trailing separator.
        ''' </summary>
        Public Function GetLogFolder() As String
            Dim folder As String = ResolvePath(If(Setting("LogFolder"), Path.Combine(AppDataFolder(), "Logs")))
            Try
                Directory.CreateDirectory(folder)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Diagnostics.Trace.TraceError("The log folder '{0}' cannot be created: {1}", folder, ex.Message)
            End Try
            Return folder.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' The application's base URL, ending with "/", e.g. "https://panel.example.com/" or
        ''' "http://127.0.0.1:8080/app/". It comes from the current request (so each host name a
        ''' reseller uses gets its own links); with no request (application start-up, background
        ''' work) from appSettings "BaseURL", and failing that from localhost.
        ''' </summary>
        Public Function GetBaseURLForAppStart() As String
            Dim context As HttpContext = HttpContext.Current
            If context IsNot Nothing Then
                Try
                    Dim request As HttpRequest = context.Request
                    Return request.Url.GetLeftPart(UriPartial.Authority) & request.ApplicationPath.TrimEnd("/"c) & "/"
                Catch ex As HttpException
                    ' No request in this context (IIS integrated mode during Application_Start).
                End Try
            End If
            Dim configured As String = Setting("BaseURL")
            If configured IsNot Nothing Then Return configured.TrimEnd("/"c) & "/"
            Return "http://localhost" & If(HostingEnvironment.ApplicationVirtualPath, "/").TrimEnd("/"c) & "/"
        End Function

        ''' <summary>
        ''' App_Data of the web application, or of the program's folder outside a web host.
        ''' </summary>
        Private Function AppDataFolder() As String
            Dim folder As String = Nothing
            If HostingEnvironment.IsHosted Then folder = HostingEnvironment.MapPath("~/App_Data")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App_Data")
            Return folder
        End Function

        ''' <summary>
        ''' A configured path made absolute: "~/x" is under the application folder, as is a relative
        ''' path; an absolute path stays as it is.
        ''' </summary>
        Private Function ResolvePath(ByVal configuredPath As String) As String
            Dim localPath As String = ToLocalPath(configuredPath)
            If localPath.StartsWith("~") Then localPath = localPath.TrimStart("~"c).TrimStart(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            If Path.IsPathRooted(localPath) Then Return localPath
            Return Path.Combine(GetBaseFolderPath(), localPath)
        End Function

        ''' <summary>
        ''' Callers build paths with "\" (the panel was written for Windows). Where the directory
        ''' separator is "/", the backslashes become slashes so the path names real folders.
        ''' </summary>
        Private Function ToLocalPath(ByVal filePath As String) As String
            If Path.DirectorySeparatorChar = "\"c OrElse filePath Is Nothing Then Return filePath
            Return filePath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        Private Function WithTrailingSeparator(ByVal folder As String) As String
            If folder.EndsWith(Path.DirectorySeparatorChar) OrElse folder.EndsWith(Path.AltDirectorySeparatorChar) Then Return folder
            Return folder & Path.DirectorySeparatorChar
        End Function
#End Region

#Region "Panel registry"
        Private ReadOnly RegistryLock As New Object()

        ''' <summary>
        ''' A value the panel keeps for itself across restarts (session time-out, licence-update
        ''' flag, fixed MimeCast password...). Missing values read as "".
        ''' </summary>
        Public Function GetRegistryKeyValueFromPanel(ByVal name As String) As String
            SyncLock RegistryLock
                Dim entry As XElement = RegistryEntry(LoadRegistry(), name)
                If entry Is Nothing Then Return String.Empty
                Return entry.Value
            End SyncLock
        End Function

        ''' <summary>
        ''' Stores a panel value, creating the store on first use.
        ''' </summary>
        Public Sub SetRegistryKeyInPanel(ByVal name As String, ByVal value As String)
            SyncLock RegistryLock
                Dim document As XDocument = LoadRegistry()
                Dim entry As XElement = RegistryEntry(document, name)
                If entry Is Nothing Then
                    entry = New XElement("value", New XAttribute("name", name))
                    document.Root.Add(entry)
                End If
                entry.Value = If(value, String.Empty)
                Dim file As String = RegistryFile()
                Directory.CreateDirectory(Path.GetDirectoryName(file))
                document.Save(file)
            End SyncLock
        End Sub

        ''' <summary>
        ''' The store is an XML file: appSettings "PanelRegistryFile", by default
        ''' App_Data/PanelRegistry.xml, holding &lt;value name="..."&gt;text&lt;/value&gt; entries.
        ''' </summary>
        Private Function RegistryFile() As String
            Return ResolvePath(If(Setting("PanelRegistryFile"), Path.Combine(AppDataFolder(), "PanelRegistry.xml")))
        End Function

        Private Function LoadRegistry() As XDocument
            Dim file As String = RegistryFile()
            If IO.File.Exists(file) Then Return XDocument.Load(file)
            Return New XDocument(New XElement("panelRegistry"))
        End Function

        ''' <summary>
        ''' Names compare without regard to case, as registry value names do.
        ''' </summary>
        Private Function RegistryEntry(ByVal document As XDocument, ByVal name As String) As XElement
            Return document.Root.Elements("value").FirstOrDefault(Function(e) String.Equals(CStr(e.Attribute("name")), name, StringComparison.OrdinalIgnoreCase))
        End Function
#End Region

    End Module

End Namespace
