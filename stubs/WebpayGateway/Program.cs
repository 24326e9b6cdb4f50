// Stand-in for the bank's card-payment gateway that the Webpay client library
// (webpay.client.Webpay) talks to. A billing service can't be had here, so this
// small server answers every transaction as declined; it never approves one.
//
// It listens on 127.0.0.1 only, speaks TLS with a server certificate it makes at start (signed by a
// CA it also makes at start) and requires a client certificate (any). On each connection it reads
// transaction bundles (one NAME=VALUE line per field, the value percent-encoded, closed by a line
// END; read and written with the client library's own TransactionBundle) and answers each with a
// bundle, following the client's protocol:
//   - a request with a TRANSACTIONTYPE other than STATUS starts a transaction: the answer is a
//     fresh TXNREFERENCE;
//   - the completion (the client sends that answer back: a known TXNREFERENCE, no TRANSACTIONTYPE)
//     and a STATUS request for a known reference answer the transaction as declined: RESULT=1,
//     RESPONSECODE=05, RESPONSETEXT=DECLINED;
//   - anything else (a request without CLIENTID, an unknown reference) is answered with an ERROR
//     field.
// Once a request on a connection has KEEPALIVE=TRUE, every answer on it has SERVERKEEPALIVE=TRUE
// and the connection stays open for the next bundle. Transactions are kept in memory for the life
// of the process.
//
// Usage: WebpayGateway --port N [--ca FILE] [--drop-results N] [--parent-pid N]
//   --port           the port on 127.0.0.1 (0: any free port). The first line on standard output
//                    is "Webpay gateway stand-in listening on 127.0.0.1:PORT".
//   --ca             writes the CA certificate (PEM) to FILE, for a client that has to trust the
//                    server; the file is there when the first line is.
//   --drop-results   to try a client's recovery from a dropped connection: the next N requests
//                    that ask for a transaction's result (a completion or a STATUS request) get no
//                    answer; the stand-in closes the connection instead, and logs
//                    "<reference> completion dropped" or "<reference> STATUS dropped".
//   --parent-pid     exits when that process has ended.

using System;
using System.Collections.Concurrent;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using webpay.client;

static class WebpayGateway
{
    private static readonly ConcurrentDictionary<string, Transaction> Transactions = new ConcurrentDictionary<string, Transaction>();
    private static long lastReference;
    private static int dropsLeft;

    public static int Main(string[] args)
    {
        int? port = null;
        string caFile = null;
        int? parentPid = null;
        try
        {
            for (int i = 0; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--port": port = int.Parse(args[++i]); break;
                    case "--ca": caFile = args[++i]; break;
                    case "--drop-results": dropsLeft = int.Parse(args[++i]); break;
                    case "--parent-pid": parentPid = int.Parse(args[++i]); break;
                    default: throw new ArgumentException("unknown argument " + args[i]);
                }
            }
            if (port == null) throw new ArgumentException("--port is needed");
        }
        catch (Exception e) when (e is ArgumentException || e is FormatException || e is IndexOutOfRangeException)
        {
            Console.Error.WriteLine("WebpayGateway: " + e.Message);
            Console.Error.WriteLine("Usage: WebpayGateway --port N [--ca FILE] [--drop-results N] [--parent-pid N]");
            return 2;
        }

        X509Certificate2 ca;
        X509Certificate2 server;
        MakeCertificates(out ca, out server);
        if (caFile != null)
        {
            File.WriteAllText(caFile, ca.ExportCertificatePem() + "\n");
        }
        lastReference = long.Parse(DateTime.UtcNow.ToString("yyMMddHHmmss")) * 10000;

        SslServerAuthenticationOptions options = new SslServerAuthenticationOptions
        {
            ServerCertificateContext = SslStreamCertificateContext.Create(server, new X509Certificate2Collection(ca), offline: true),
            ClientCertificateRequired = true,
            // Any client certificate will do; a connection without one is refused.
            RemoteCertificateValidationCallback = (sender, certificate, chain, errors) => certificate != null,
            CertificateRevocationCheckMode = X509RevocationMode.NoCheck,
        };

        TcpListener listener = new TcpListener(IPAddress.Loopback, port.Value);
        listener.Start();
        Console.WriteLine("Webpay gateway stand-in listening on 127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port);
        if (parentPid != null)
        {
            WatchParent(parentPid.Value);
        }
        while (true)
        {
            TcpClient client = listener.AcceptTcpClient();
            Task.Run(() => Serve(client, options));
        }
    }

    private static void Serve(TcpClient client, SslServerAuthenticationOptions options)
    {
        using (client)
        using (SslStream ssl = new SslStream(client.GetStream(), false))
        {
            try
            {
                ssl.AuthenticateAsServer(options);
                bool keepAlive = false;
                while (true)
                {
                    // Ends with an IOException when the client closes the connection.
                    TransactionBundle request = TransactionBundle.getTransactionBundle(ssl);
                    TransactionBundle reply = Answer(request);
                    if (reply == null)
                    {
                        return;
                    }
                    // Once a request on this connection asked for KEEPALIVE, the connection stays
                    // open (the completion that follows carries only the answer's fields).
                    keepAlive |= "TRUE".Equals(request.getValue("KEEPALIVE"), StringComparison.OrdinalIgnoreCase);
                    if (keepAlive)
                    {
                        reply.setValue("SERVERKEEPALIVE", "TRUE");
                    }
                    byte[] data = Encoding.UTF8.GetBytes(reply.toEndString());
                    ssl.Write(data, 0, data.Length);
                    ssl.Flush();
                    if (!keepAlive)
                    {
                        return;
                    }
                }
            }
            catch (System.Security.Authentication.AuthenticationException e)
            {
                Console.WriteLine("Refused a connection: " + e.Message);
            }
            catch (Exception e) when (e is IOException || e is ObjectDisposedException)
            {
                // The connection is closed or broken; nothing more comes on it.
            }
        }
    }

    private static TransactionBundle Answer(TransactionBundle request)
    {
        string type = request.getValue("TRANSACTIONTYPE");
        string reference = request.getValue("TXNREFERENCE");
        Transaction transaction;

        // A request (a new transaction or STATUS) names the client; the completion is the client's
        // copy of the answer to its request, so it carries only what that answer held.
        if (type != null && string.IsNullOrEmpty(request.getValue("CLIENTID")))
        {
            return Error("CLIENTID is missing");
        }

        if (type != null && !type.Equals("STATUS", StringComparison.OrdinalIgnoreCase))
        {
            transaction = new Transaction(Interlocked.Increment(ref lastReference).ToString(), type, request);
            Transactions[transaction.Reference] = transaction;
            Console.WriteLine(transaction.Reference + " " + type + " started");
            TransactionBundle started = new TransactionBundle();
            started.setValue("TXNREFERENCE", transaction.Reference);
            return started;
        }

        // The completion (no TRANSACTIONTYPE) and a STATUS request name a transaction by reference.
        if (string.IsNullOrEmpty(reference) || !Transactions.TryGetValue(reference, out transaction))
        {
            return Error(type == null && string.IsNullOrEmpty(reference)
                ? "TRANSACTIONTYPE is missing"
                : "Unknown transaction reference " + reference);
        }
        // --drop-results: no answer, the connection is closed (Serve returns).
        if (Interlocked.Decrement(ref dropsLeft) >= 0)
        {
            Console.WriteLine(transaction.Reference + " " + (type ?? "completion") + " dropped");
            return null;
        }
        if (transaction.Decline())
        {
            Console.WriteLine(transaction.Reference + " " + transaction.Type + " declined");
        }
        return transaction.Result();
    }

    /// <summary>Ends the program when the process that started it has ended.</summary>
    private static void WatchParent(int pid)
    {
        Thread watcher = new Thread(() =>
        {
            while (true)
            {
                Thread.Sleep(1000);
                try
                {
                    using (System.Diagnostics.Process parent = System.Diagnostics.Process.GetProcessById(pid))
                    {
                        if (parent.HasExited) break;
                    }
                }
                catch (ArgumentException)
                {
                    break;
                }
            }
            Console.WriteLine("Parent process " + pid + " has ended; stopping");
            Environment.Exit(0);
        });
        watcher.IsBackground = true;
        watcher.Start();
    }

    private static TransactionBundle Error(string text)
    {
        TransactionBundle error = new TransactionBundle();
        error.setValue("ERROR", text);
        return error;
    }

    /// <summary>
    /// A CA and a server certificate for localhost and 127.0.0.1 signed by it, both made anew at
    /// each start. Each CA has a name of its own: Mono's trust store keeps a CA in a file named by
    /// a hash of its name, so a second CA with the same name would not be trusted beside the first.
    /// </summary>
    private static void MakeCertificates(out X509Certificate2 ca, out X509Certificate2 server)
    {
        DateTimeOffset notBefore = DateTimeOffset.UtcNow.AddMinutes(-5);
        DateTimeOffset notAfter = DateTimeOffset.UtcNow.AddDays(30);

        using (RSA caKey = RSA.Create(2048))
        using (RSA serverKey = RSA.Create(2048))
        {
            CertificateRequest caRequest = new CertificateRequest("CN=Webpay gateway stand-in CA " + Guid.NewGuid().ToString("N"), caKey, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
            caRequest.CertificateExtensions.Add(new X509BasicConstraintsExtension(true, false, 0, true));
            caRequest.CertificateExtensions.Add(new X509KeyUsageExtension(X509KeyUsageFlags.KeyCertSign | X509KeyUsageFlags.CrlSign, true));
            caRequest.CertificateExtensions.Add(new X509SubjectKeyIdentifierExtension(caRequest.PublicKey, false));
            ca = caRequest.CreateSelfSigned(notBefore, notAfter);

            CertificateRequest request = new CertificateRequest("CN=localhost", serverKey, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
            request.CertificateExtensions.Add(new X509BasicConstraintsExtension(false, false, 0, false));
            request.CertificateExtensions.Add(new X509KeyUsageExtension(X509KeyUsageFlags.DigitalSignature | X509KeyUsageFlags.KeyEncipherment, true));
            request.CertificateExtensions.Add(new X509EnhancedKeyUsageExtension(new OidCollection { new Oid("1.3.6.1.5.5.7.3.1") }, false));
            request.CertificateExtensions.Add(new X509SubjectKeyIdentifierExtension(request.PublicKey, false));
            request.CertificateExtensions.Add(X509AuthorityKeyIdentifierExtension.CreateFromCertificate(ca, true, false));
            SubjectAlternativeNameBuilder names = new SubjectAlternativeNameBuilder();
            names.AddDnsName("localhost");
            names.AddIpAddress(IPAddress.Loopback);
            request.CertificateExtensions.Add(names.Build());

            byte[] serial = new byte[16];
            RandomNumberGenerator.Fill(serial);
            // A positive serial whose first byte is not 0: DER wants no leading zero byte, and OpenSSL refuses a certificate with one.
            serial[0] = (byte)((serial[0] & 0x7F) | 0x40);
            using (X509Certificate2 signed = request.Create(ca, notBefore, notAfter, serial))
            using (X509Certificate2 withKey = signed.CopyWithPrivateKey(serverKey))
            {
                // Loaded from PKCS#12 so that the key is usable by the TLS layer on every platform.
                server = X509CertificateLoader.LoadPkcs12(withKey.Export(X509ContentType.Pkcs12), null);
            }
        }
    }

    private sealed class Transaction
    {
        private readonly object gate = new object();
        private bool declined;

        public Transaction(string reference, string type, TransactionBundle request)
        {
            this.Reference = reference;
            this.Type = type;
            this.Request = request;
        }

        public string Reference { get; }

        public string Type { get; }

        /// <summary>The fields the client sent when it started the transaction.</summary>
        public TransactionBundle Request { get; }

        /// <summary>Declines the transaction; false when it was already declined.</summary>
        public bool Decline()
        {
            lock (this.gate)
            {
                if (this.declined)
                {
                    return false;
                }
                this.declined = true;
                return true;
            }
        }

        public TransactionBundle Result()
        {
            TransactionBundle result = new TransactionBundle();
            result.setValue("TXNREFERENCE", this.Reference);
            result.setValue("RESULT", "1");
            result.setValue("RESPONSECODE", "05");
            result.setValue("RESPONSETEXT", "DECLINED");
            return result;
        }
    }
}
