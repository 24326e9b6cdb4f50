// Example: one transaction through the Webpay client library (004_webpayclient,
// webpay.client.Webpay) against the gateway stand-in (stubs/WebpayGateway), then the response
// fields. Run it with mono through ../example.sh, which starts and stops the stand-in.
//
// Usage: mono WebpayExample.exe <port> <ca-file>
//   <ca-file> is the stand-in's CA certificate (WebpayGateway --ca <file>).

using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using webpay.client;

static class WebpayExample
{
    public static int Main(string[] args)
    {
        if (args.Length < 2)
        {
            Console.Error.WriteLine("Usage: mono WebpayExample.exe <port> <ca-file>");
            return 2;
        }
        int port = int.Parse(args[0]);

        // The client accepts the server certificate only when the platform finds no fault with it,
        // so the stand-in's CA goes into this user's trusted roots first, as Mono's cert-sync --user
        // would put it: the classic store and the one Mono's TLS layer (BoringSSL) reads, both under
        // ~/.config/.mono (example.sh points XDG_CONFIG_HOME at a folder of its own).
        Mono.Security.X509.X509Certificate ca = new Mono.Security.X509.X509Certificate(PemToDer(File.ReadAllText(args[1])));
        Mono.Security.X509.X509StoreManager.CurrentUser.TrustedRoot.Import(ca);
        Mono.Security.X509.X509StoreManager.NewCurrentUser.TrustedRoot.Import(ca);

        // The client certificate the client authenticates with: any will do for the stand-in.
        const string passphrase = "example-passphrase";
        string certificatePath = Path.Combine(Path.GetTempPath(), "webpay-example-client-" + Guid.NewGuid().ToString("N") + ".pfx");
        File.WriteAllBytes(certificatePath, MakeClientCertificate(passphrase));
        try
        {
            Webpay webpay = new Webpay("10000001", certificatePath, passphrase);
            // The server certificate names localhost (Mono does not match an IP address against it);
            // localhost is 127.0.0.1, where the stand-in listens.
            webpay.setServers("localhost");
            webpay.setPort(port);
            webpay.setValue("TRANSACTIONTYPE", "PURCHASE");
            webpay.setValue("TOTALAMOUNT", "10.00");
            webpay.setValue("CARDDATA", "4111111111111111");
            webpay.setValue("CARDEXPIRYDATE", "1230");
            webpay.execute();

            foreach (string name in webpay.ResponseNames)
            {
                Console.WriteLine(name + "=" + webpay.getValue(name));
            }
        }
        finally
        {
            File.Delete(certificatePath);
        }
        return 0;
    }

    /// <summary>
    /// A self-signed client certificate with its key, as PKCS#12 bytes protected by the passphrase.
    /// Made with Mono.Security: Mono has no CertificateRequest.
    /// </summary>
    private static byte[] MakeClientCertificate(string passphrase)
    {
        using (RSA key = new RSACryptoServiceProvider(2048))
        {
            Mono.Security.X509.X509CertificateBuilder builder = new Mono.Security.X509.X509CertificateBuilder(3);
            byte[] serial = new byte[16];
            using (RandomNumberGenerator random = RandomNumberGenerator.Create())
            {
                random.GetBytes(serial);
            }
            serial[0] &= 0x7F;
            builder.SerialNumber = serial;
            builder.IssuerName = "CN=Webpay example client";
            builder.SubjectName = "CN=Webpay example client";
            builder.NotBefore = DateTime.UtcNow.AddMinutes(-5);
            builder.NotAfter = DateTime.UtcNow.AddDays(1);
            builder.SubjectPublicKey = key;
            builder.Hash = "SHA256";
            byte[] certificate = builder.Sign(key);

            Mono.Security.X509.PKCS12 pkcs12 = new Mono.Security.X509.PKCS12();
            pkcs12.Password = passphrase;
            pkcs12.AddCertificate(new Mono.Security.X509.X509Certificate(certificate));
            pkcs12.AddPkcs8ShroudedKeyBag(key);
            return pkcs12.GetBytes();
        }
    }

    private static byte[] PemToDer(string pem)
    {
        const string begin = "-----BEGIN CERTIFICATE-----";
        const string end = "-----END CERTIFICATE-----";
        int start = pem.IndexOf(begin, StringComparison.Ordinal) + begin.Length;
        return Convert.FromBase64String(pem.Substring(start, pem.IndexOf(end, start, StringComparison.Ordinal) - start));
    }
}
