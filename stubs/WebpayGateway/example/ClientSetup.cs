// What a Webpay client (webpay.client) needs under Mono to talk to the gateway stand-in: trust in
// the stand-in's CA and a client certificate. Used by the example (Program.cs) and by the tests
// (tests/Webpay), which reference this project.

using System;
using System.IO;
using System.Security.Cryptography;

public static class ClientSetup
{
    /// <summary>
    /// Adds the stand-in's CA certificate (the PEM file of WebpayGateway --ca) to this user's
    /// trusted roots, as Mono's cert-sync --user would put it: the classic store and the one Mono's
    /// TLS layer (BoringSSL) reads, both under $XDG_CONFIG_HOME/.mono (~/.config/.mono without it).
    /// The client accepts the server certificate only when the platform finds no fault with it.
    /// Mono fixes that folder the first time the process opens a store or a TLS connection, so
    /// XDG_CONFIG_HOME has to be set before then for the trust to go elsewhere.
    /// </summary>
    public static void TrustCertificateAuthority(string caFile)
    {
        // Mono.Security reads PEM as well as DER.
        Mono.Security.X509.X509Certificate ca = new Mono.Security.X509.X509Certificate(File.ReadAllBytes(caFile));
        Mono.Security.X509.X509StoreManager.CurrentUser.TrustedRoot.Import(ca);
        Mono.Security.X509.X509StoreManager.NewCurrentUser.TrustedRoot.Import(ca);
    }

    /// <summary>
    /// A self-signed client certificate with its key, as PKCS#12 bytes protected by the passphrase;
    /// any will do for the stand-in. Made with Mono.Security: Mono has no CertificateRequest.
    /// </summary>
    public static byte[] MakeClientCertificate(string subject, string passphrase)
    {
        using (RSA key = new RSACryptoServiceProvider(2048))
        {
            Mono.Security.X509.X509CertificateBuilder builder = new Mono.Security.X509.X509CertificateBuilder(3);
            byte[] serial = new byte[16];
            using (RandomNumberGenerator random = RandomNumberGenerator.Create())
            {
                random.GetBytes(serial);
            }
            // A positive serial whose first byte is not 0: DER wants no leading zero byte, and OpenSSL refuses a certificate with one.
            serial[0] = (byte)((serial[0] & 0x7F) | 0x40);
            builder.SerialNumber = serial;
            builder.IssuerName = subject;
            builder.SubjectName = subject;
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
}
