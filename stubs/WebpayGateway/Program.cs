// Stand-in for the bank's card-payment gateway that the Webpay client library
// (004_webpayclient, webpay.client.Webpay) talks to. A billing service can't be had here, so this
// small server answers every transaction as declined; it never approves one.
//
// It listens on 127.0.0.1 only, speaks TLS with a server certificate it makes at start (signed by a
// CA it also makes at start) and requires a client certificate (any). On each connection it reads
// transaction bundles (one NAME=VALUE line per field, the value percent-encoded, closed by a line
// END) and answers each with a bundle, following the client's protocol:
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
// Usage: WebpayGateway <port> [--ca <file>]
//   --ca writes the CA certificate (PEM) to <file>, for a client that has to trust the server.

using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

static class WebpayGateway
{
    private static readonly ConcurrentDictionary<string, Transaction> Transactions = new ConcurrentDictionary<string, Transaction>();
    private static long lastReference;

    public static int Main(string[] args)
    {
        if (args.Length < 1 || !int.TryParse(args[0], out int port))
        {
            Console.Error.WriteLine("Usage: WebpayGateway <port> [--ca <file>]");
            return 2;
        }
        string caFile = null;
        for (int i = 1; i < args.Length - 1; i++)
        {
            if (args[i] == "--ca") caFile = args[i + 1];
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

        TcpListener listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("Webpay gateway stand-in listening on 127.0.0.1:" + port);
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
                    Bundle request = Bundle.Read(ssl);
                    if (request == null)
                    {
                        return;
                    }
                    Bundle reply = Answer(request);
                    // Once a request on this connection asked for KEEPALIVE, the connection stays
                    // open (the completion that follows carries only the answer's fields).
                    keepAlive |= "TRUE".Equals(request.Get("KEEPALIVE"), StringComparison.OrdinalIgnoreCase);
                    if (keepAlive)
                    {
                        reply.Set("SERVERKEEPALIVE", "TRUE");
                    }
                    byte[] data = Encoding.UTF8.GetBytes(reply.ToWire());
                    ssl.Write(data, 0, data.Length);
                    ssl.Flush();
                    if (!keepAlive)
                    {
                        return;
                    }
                }
            }
            catch (Exception e) when (e is IOException || e is System.Security.Authentication.AuthenticationException || e is ObjectDisposedException)
            {
                Console.WriteLine("Connection ended: " + e.Message);
            }
        }
    }

    private static Bundle Answer(Bundle request)
    {
        string type = request.Get("TRANSACTIONTYPE");
        string reference = request.Get("TXNREFERENCE");
        Transaction transaction;

        // A request (a new transaction or STATUS) names the client; the completion is the client's
        // copy of the answer to its request, so it carries only what that answer held.
        if (type != null && string.IsNullOrEmpty(request.Get("CLIENTID")))
        {
            return Bundle.WithError("CLIENTID is missing");
        }

        if (type != null && !type.Equals("STATUS", StringComparison.OrdinalIgnoreCase))
        {
            transaction = new Transaction(Interlocked.Increment(ref lastReference).ToString(), type, request);
            Transactions[transaction.Reference] = transaction;
            Console.WriteLine(transaction.Reference + " " + type + " started");
            Bundle started = new Bundle();
            started.Set("TXNREFERENCE", transaction.Reference);
            return started;
        }

        // The completion (no TRANSACTIONTYPE) and a STATUS request name a transaction by reference.
        if (string.IsNullOrEmpty(reference) || !Transactions.TryGetValue(reference, out transaction))
        {
            return Bundle.WithError(type == null && string.IsNullOrEmpty(reference)
                ? "TRANSACTIONTYPE is missing"
                : "Unknown transaction reference " + reference);
        }
        if (transaction.Decline())
        {
            Console.WriteLine(transaction.Reference + " " + transaction.Type + " declined");
        }
        return transaction.Result();
    }

    /// <summary>
    /// A CA and a server certificate for localhost and 127.0.0.1 signed by it, both made anew at
    /// each start.
    /// </summary>
    private static void MakeCertificates(out X509Certificate2 ca, out X509Certificate2 server)
    {
        DateTimeOffset notBefore = DateTimeOffset.UtcNow.AddMinutes(-5);
        DateTimeOffset notAfter = DateTimeOffset.UtcNow.AddDays(30);

        using (RSA caKey = RSA.Create(2048))
        using (RSA serverKey = RSA.Create(2048))
        {
            CertificateRequest caRequest = new CertificateRequest("CN=Webpay gateway stand-in CA", caKey, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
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
            serial[0] &= 0x7F;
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

        public Transaction(string reference, string type, Bundle request)
        {
            this.Reference = reference;
            this.Type = type;
            this.Request = request;
        }

        public string Reference { get; }

        public string Type { get; }

        /// <summary>The fields the client sent when it started the transaction.</summary>
        public Bundle Request { get; }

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

        public Bundle Result()
        {
            Bundle result = new Bundle();
            result.Set("TXNREFERENCE", this.Reference);
            result.Set("RESULT", "1");
            result.Set("RESPONSECODE", "05");
            result.Set("RESPONSETEXT", "DECLINED");
            return result;
        }
    }

    /// <summary>
    /// The named fields of one request or reply. On the wire: NAME=VALUE lines, the value
    /// percent-encoded, closed by a line END.
    /// </summary>
    private sealed class Bundle
    {
        private readonly List<string> names = new List<string>();
        private readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public static Bundle WithError(string text)
        {
            Bundle bundle = new Bundle();
            bundle.Set("ERROR", text);
            return bundle;
        }

        public string Get(string name)
        {
            string value;
            return this.values.TryGetValue(name, out value) ? value : null;
        }

        public void Set(string name, string value)
        {
            if (!this.values.ContainsKey(name))
            {
                this.names.Add(name);
            }
            this.values[name] = value;
        }

        public string ToWire()
        {
            StringBuilder sb = new StringBuilder();
            foreach (string name in this.names)
            {
                sb.Append(name).Append('=').Append(Uri.EscapeDataString(this.values[name])).Append('\n');
            }
            return sb.Append("END\n").ToString();
        }

        /// <summary>Reads one bundle; null when the connection closes before it starts.</summary>
        public static Bundle Read(Stream stream)
        {
            Bundle bundle = new Bundle();
            bool any = false;
            while (true)
            {
                string line = ReadLine(stream);
                if (line == null)
                {
                    if (!any)
                    {
                        return null;
                    }
                    throw new IOException("The connection closed inside a bundle");
                }
                any = true;
                if (line == "END")
                {
                    return bundle;
                }
                int equals = line.IndexOf('=');
                if (equals > 0)
                {
                    bundle.Set(line.Substring(0, equals), Uri.UnescapeDataString(line.Substring(equals + 1)));
                }
            }
        }

        private static string ReadLine(Stream stream)
        {
            MemoryStream line = new MemoryStream();
            int b;
            while ((b = stream.ReadByte()) != -1)
            {
                if (b == '\n')
                {
                    return Encoding.UTF8.GetString(line.ToArray()).TrimEnd('\r');
                }
                line.WriteByte((byte)b);
            }
            return line.Length == 0 ? null : Encoding.UTF8.GetString(line.ToArray());
        }
    }
}
