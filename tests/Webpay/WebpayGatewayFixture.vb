Imports System.IO
Imports WebpayClient = webpay.client.Webpay
Imports Xunit

''' <summary>The tests of the Webpay client: one collection, so that one WebpayGatewayFixture serves them all
''' (Mono fixes the folder of its trust store once per process; see the fixture).</summary>
<CollectionDefinition(WebpayGatewayFixture.Collection)>
Public Class WebpayGatewayCollection
    Implements ICollectionFixture(Of WebpayGatewayFixture)
End Class

''' <summary>
''' Starts the Webpay gateway stand-in (stubs/WebpayGateway, built with the tests) on a free port of 127.0.0.1,
''' makes this process trust it and makes a client certificate for the Webpay client; Dispose stops the
''' stand-in and removes the trust and the certificate.
''' </summary>
''' <remarks>
''' The client accepts a server certificate only when Mono finds no fault with it, so the CA of each stand-in
''' (a new one at each start) goes into Mono's trusted roots of the user, as the example does it (ClientSetup
''' of stubs/WebpayGateway/example). Mono keeps those under $XDG_CONFIG_HOME/.mono and reads the variable once,
''' the first time the process opens a certificate store or a TLS connection; so the fixture points
''' XDG_CONFIG_HOME at a temporary folder of its own first thing, and checks that the CA went there (it would
''' not if something in the test process had used TLS or a store before).
''' </remarks>
Public Class WebpayGatewayFixture
    Implements IDisposable

    Public Const Collection = "Webpay gateway"
    Private Const ClientId = "10000001"
    Private Const Passphrase = "test-passphrase"

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "talrirel-webpay-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _configHome As String = Path.Combine(_folder, "config")
    Private ReadOnly _previousConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly _certificatePath As String = Path.Combine(_folder, "client.pfx")

    ''' <summary>The stand-in as it starts by default: it answers every request.</summary>
    Public ReadOnly Property Gateway As StandInProcess

    Public Sub New()
        Directory.CreateDirectory(_configHome)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _configHome)
        Try
            File.WriteAllBytes(_certificatePath, ClientSetup.MakeClientCertificate("CN=TalriRel tests", Passphrase))
            Gateway = StartGateway()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>Starts a stand-in with the options given (e.g. "--drop-results 1") and trusts its CA; the caller disposes it.</summary>
    Public Function StartGateway(Optional options As String = "") As StandInProcess
        Dim caFile = Path.Combine(_folder, "ca-" & Guid.NewGuid().ToString("N") & ".pem")
        Dim gateway As New StandInProcess("Webpay gateway stand-in", StandInProcess.BuiltDll("WebpayGateway"), $"--ca ""{caFile}"" {options}")
        Try
            Dim trusted = TrustStoreFiles()
            ClientSetup.TrustCertificateAuthority(caFile)
            If TrustStoreFiles() <> trusted + 2 Then
                Throw New InvalidOperationException($"The stand-in's CA did not go into both of Mono's trust stores under {_configHome}: " &
                                                    "something in this process opened a certificate store or a TLS connection before the fixture set XDG_CONFIG_HOME.")
            End If
        Catch
            gateway.Dispose()
            Throw
        End Try
        Return gateway
    End Function

    ''' <summary>The files of the trust stores under the fixture's folder (the classic store and the one of Mono's TLS layer).</summary>
    Private Function TrustStoreFiles() As Integer
        Dim stores = Path.Combine(_configHome, ".mono")
        Return If(Directory.Exists(stores), Directory.GetFiles(stores, "*", SearchOption.AllDirectories).Length, 0)
    End Function

    ''' <summary>A Webpay client with the fixture's client certificate, for the stand-in given. It connects to
    ''' localhost: the server certificate names localhost, and Mono matches no IP address against it.</summary>
    Public Function Client(gateway As StandInProcess) As WebpayClient
        Dim webpay As New WebpayClient(ClientId, _certificatePath, Passphrase)
        webpay.setServers("localhost")
        webpay.setPort(gateway.Port)
        Return webpay
    End Function

    ''' <summary>Stops the stand-in, restores XDG_CONFIG_HOME and deletes the folder (trust stores, CA files, client certificate).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Gateway?.Dispose()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _previousConfigHome)
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
