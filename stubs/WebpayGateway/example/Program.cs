// Example: one transaction through the Webpay client library
// (webpay.client.Webpay) against the gateway stand-in (stubs/WebpayGateway), then the response
// fields. Run it with mono through ../example.sh, which starts and stops the stand-in.
//
// Usage: mono WebpayExample.exe <port> <ca-file>
//   <ca-file> is the stand-in's CA certificate (WebpayGateway --ca <file>).

using System;
using System.IO;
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

        // Trust in the stand-in's CA (example.sh points XDG_CONFIG_HOME at a folder of its own), and
        // the client certificate the client authenticates with.
        ClientSetup.TrustCertificateAuthority(args[1]);
        const string passphrase = "example-passphrase";
        string certificatePath = Path.Combine(Path.GetTempPath(), "webpay-example-client-" + Guid.NewGuid().ToString("N") + ".pfx");
        File.WriteAllBytes(certificatePath, ClientSetup.MakeClientCertificate("CN=Webpay example client", passphrase));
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
}
