/*
 * Sends a request bundle to a gateway over a TLS connection authenticated with a client
 * certificate, in up to two exchanges. The first, the init exchange, returns a transaction
 * reference; the second, the completion exchange, sends that reply back and reads the final
 * result. Callers build the request with setServers, setPort and setValue, then call execute,
 * which runs doExecute under a timeout and leaves the last reply in results for getValue,
 * ResponseNames and ToString. Streams come either from a static pool keyed by certificate path,
 * port and first server, or from connect, which walks each server and resolved address until one
 * authenticates. If completion fails and a reference is known, the request is re-sent as a STATUS
 * type up to three times. Timeouts and the key storage flag are read from app settings once and
 * cached in static fields.
 */
namespace webpay.client
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Net;
    using System.Net.Security;
    using System.Net.Sockets;
    using System.Runtime.InteropServices;
    using System.Security.Authentication;
    using System.Security.Cryptography;
    using System.Security.Cryptography.X509Certificates;
    using System.Text;
    using System.Threading;

    /// <summary>
    /// An instance keeps a single request bundle, a single response bundle and a single stream. The
    /// debug switch, the timeout caches, the storage flag cache and the connection pool are static
    /// and shared by every instance in the process.
    /// </summary>
    public class Webpay
    {
        #region parameters and flags

        /// <summary>
        /// Used in trying to identify which version of the client is in use
        /// </summary>
        private static string VERSION_SYSTEM_ENV_VER = System.Environment.Version.ToString(3);

        /// <summary>
        /// The label for the runtime version number
        /// </summary>
        private const string VERSION_SYSTEM_ENV_VER_LABEL = "SYSTEM_ENV_VERSION";

        /// <summary>
        /// How we describe this client to the gateway
        /// </summary>
        private const string CLIENTTYPE = "Webpay.NET";

        /// <summary>
        /// Version of the client api
        /// </summary>
        private const string VERSION = "v2.1";

        /// <summary>
        /// Message from the client api to indicate a connection was successful
        /// </summary>
        private const string CONNECT_SUCCESS = "Connection Successful";

        /// <summary>
        /// An SSL ReadTimeout value below the Minimum value is likely to cause unexpected behaviour.
        /// </summary>
        private const int SSL_TIMEOUT_READ_MIN = 1000;

        /// <summary>
        /// An SSL WriteTimeout value below the Minimum value is likely to cause unexpected behaviour.
        /// </summary>
        private const int SSL_TIMEOUT_WRITE_MIN = 1000;

        /// <summary>
        /// An SSL WriteTimeout value above the Maximum value is not recommended.
        /// </summary>
        private const int SSL_TIMEOUT_WRITE_MAX = 30000;

        /// <summary>
        /// An SSL ReadTimeout value above the Maximum value is not recommended.
        /// </summary>
        private const int SSL_TIMEOUT_READ_MAX = 30000;

        /// <summary>
        /// Default value for the ssl Read Timeout.
        /// </summary>
        private const int SSL_TIMEOUT_READ_DEFAULT = 15000;

        /// <summary>
        /// Default value for the ssl Write Timeout.
        /// </summary>
        private const int SSL_TIMEOUT_WRITE_DEFAULT = 15000;

        /// <summary>
        /// An execute method Timeout value below the Minimum value is likely to cause unexpected behaviour.
        /// </summary>
        private const int EXECUTE_METHOD_TIMEOUT_MIN = 30000;

        /// <summary>
        /// An execute method Timeout value above the Maximum value is not recommended.
        /// </summary>
        private const int EXECUTE_METHOD_TIMEOUT_MAX = 60000;

        /// <summary>
        /// Default Value for the execute method Timeout
        /// </summary>
        private const int EXECUTE_METHOD_TIMEOUT_DEFAULT = 45000;

        /// <summary>
        /// Value to set the X509KeyStorageFlag.None.
        /// Unable to apply attributes at run-time.
        /// Have to set attribute=None, recompile and install.
        /// </summary>
        private const AvailableFlags X509_KEY_STORAGE_FLAG_DEFAULT = AvailableFlags.None;

        /// <summary>
        /// 1: Return the connection
        /// </summary>
        private const int RETURN_CONNECTION = 1;

        /// <summary>
        /// 0: Connect
        /// </summary>
        private const int GET_CONNECTION = 0;

        /// <summary>
        /// Current Transaction's keep-alive
        /// </summary>
        private const string KEEPALIVE = "KEEPALIVE";

        /// <summary>
        /// Current Transaction's transactiontype
        /// </summary>
        private const string TRANSACTIONTYPE = "TRANSACTIONTYPE";

        /// <summary>
        /// The label for the version number
        /// </summary>
        private const string VERSION_LABEL = "VERSION";
        /// <summary>
        /// Field name under which initWebpay places CLIENTTYPE in the request bundle.
        /// </summary>
        private const string CLIENTTYPE_LABEL = "CLIENTTYPE";
        private const string THIS = "webpay.client.Webpay";
        /// <summary>
        /// Compared case-sensitively with the reply's SERVERKEEPALIVE and with the DEBUG value
        /// passed to setValue.
        /// </summary>
        private const string TRUE = "TRUE";
        /// <summary>
        /// doExecute compares this with the request's TRANSACTIONTYPE, ignoring case; a STATUS
        /// request runs only the init exchange.
        /// </summary>
        private const string STATUS = "STATUS";

        private const string CONNECT_TIMEOUT_AFTER = "Connection timed out after ";
        private const string CONNECT_TIMEOUT_AFTER_MS = "ms";
        private const string CONNECTION_TIMED_OUT = "Connection timed out";

        /// <summary>
        /// String when trying to establish a connection to the server
        /// </summary>
        private const string SERVER_ADDRESS_ERROR = "Server Address not specified";

        #endregion

        /// <summary>
        /// Static, so a DEBUG setValue on any instance switches debugging for every instance;
        /// logBasicDetails and showSslInfo return early while it is false.
        /// </summary>
        private static bool debuggingOn = false;
        /// <summary>
        /// Outgoing request fields. initWebpay seeds the version fields, setValue and
        /// initTransaction add to them, and connectedInitTransaction sends them; the bundle is
        /// never cleared, so fields persist across execute calls.
        /// </summary>
        private TransactionBundle bundle = new TransactionBundle();
        /// <summary>
        /// Passphrase used to open the certificate file on every connect attempt.
        /// </summary>
        private string certificatePassword;
        /// <summary>
        /// Certificate file path; it is checked for existence at construction and is the first part
        /// of the pool key.
        /// </summary>
        private string certificatePath;
        /// <summary>
        /// Sent as CLIENTID on every init exchange.
        /// </summary>
        private string clientID;
        private char[] passphrase;
        /// <summary>
        /// Starts as an empty string and holds the reference from the last init reply that had no
        /// Error.
        /// </summary>
        private string lastTxnRef = new StringBuilder().ToString();

        /// <summary>
        /// Zero until setPort is called; connect rejects any value below 1.
        /// </summary>
        private int serverPort;
        /// <summary>
        /// Set by setServers. servers[0] is part of the pool key even when a later server is the
        /// one that connected.
        /// </summary>
        private string[] servers;
        /// <summary>
        /// The stream in use. It is set to null when it is handed to the pool, so this instance's
        /// finalizer does not close a pooled stream.
        /// </summary>
        private SslStream sslStream;
        /// <summary>
        /// Only connect sets this; a stream taken from the pool leaves it unchanged.
        /// </summary>
        private TcpClient theTcpClient = null;
        /// <summary>
        /// Process-wide pool that maps a key string to a synchronized queue of ManagedConnection
        /// wrappers.
        /// </summary>
        private static Hashtable connectionsHT = Hashtable.Synchronized(new Hashtable());

        /// <summary>
        /// Last reply read. getValue, ResponseNames and ToString read it, and initTransaction
        /// carries its TXNREFERENCE into the next request.
        /// </summary>
        private TransactionBundle results = new TransactionBundle();

        /// <summary>
        /// Zero means the setting has not been read yet; getExecuteMethodTimeout fills it on first
        /// use.
        /// </summary>
        private static int executeMethodTimeout = 0;
        private static Hashtable securityOptionsCache = Hashtable.Synchronized(new Hashtable());
        /// <summary>
        /// Zero until the first connect reads the setting, the same as executeMethodTimeout.
        /// </summary>
        private static int sslTimeoutRead = 0;
        private static int sslTimeoutWrite = 0;

        /** X509KeyStorageFlag Local Variables **/
        private static bool x509KeyStorageFlagInitialised = false;
        /// <summary>
        /// Meaningful only once x509KeyStorageFlagInitialised is true; getX509StorageFlag sets both
        /// together.
        /// </summary>
        private static AvailableFlags x509KeyStorageFlagValue = AvailableFlags.None;


        /// <summary>
        /// The constructor initializes a new instance of the Webpay class using a certificate and its Passphrase. Certificate is contained in a file
        /// </summary>
        /// <param name="clientID">String containing the gateway client id supplied by the bank for this client</param>
        /// <param name="certificatePath">String containing the path to the certificate</param>
        /// <param name="certificatePassphrase">String containing the passphrase of the certificate</param>
        public Webpay(string clientID, string certificatePath, string certificatePassphrase)
        {
            try
            {
                this.initWebpay(clientID, certificatePath, certificatePassphrase);
            }
            catch (Exception ex)
            {
                this.DebugMessage("Exception Initialising Webpay object: " + ex.Message);
                // Rethrown as a plain Exception carrying only the message, so callers cannot catch
                // ArgumentException or FileNotFoundException by type and the original stack is
                // lost.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Runs action on a thread-pool thread through delegate BeginInvoke and waits up to
        /// timeoutMilliseconds. If it finishes in time, EndInvoke rethrows any exception the action
        /// raised. Otherwise the worker thread, which the wrapper captured, is aborted and a
        /// TimeoutException is thrown. Example: with the 45000 ms default, a doExecute that blocks
        /// for 50 s is aborted at 45 s.
        /// </summary>
        private static void CallWithTimeout(Action action, int timeoutMilliseconds)
        {
            Thread threadToKill = null;
            Action wrappedAction = () =>
            {
                // Records the worker thread so the timeout branch can abort it.
                threadToKill = Thread.CurrentThread;
                action();
            };

            IAsyncResult result = wrappedAction.BeginInvoke(null, null);
            if (result.AsyncWaitHandle.WaitOne(timeoutMilliseconds))
            {
                // Passes exceptions from the action, such as an IOException from doExecute, on to
                // execute's caller.
                wrappedAction.EndInvoke(result);
            }
            else
            {
                // The abort raises ThreadAbortException in the worker, so doExecute stops wherever
                // it is, possibly in the middle of an exchange.
                threadToKill.Abort();
                throw new TimeoutException();
            }
        }

        /// <summary>
        /// Second exchange. It sends back the init reply held in results, not the request bundle,
        /// on the stream initTransaction left open, then replaces results with the final reply. If
        /// the send or the read throws, results still holds the init reply.
        /// </summary>
        private void completeTransaction()
        {
            try
            {
                this.DebugMessage("completeTransaction: starting");
                this.sendData(this.results.toEndString());
                this.results = this.readStuff();

                this.logBasicDetails();
                this.DebugMessage("completeTransaction: finished");
            }
            catch (Exception ex)
            {
                this.DebugMessage("Exception found during complete transaction e=" + ex.Message);
                // Rethrown unchanged so doExecute can catch an IOException and fall back to status
                // checks.
                throw;
            }
        }

        /// <summary>
        /// Tries each server in list order and, for each one, every address its DNS lookup returns,
        /// returning at the first stream that authenticates. A failed attempt is kept as the last
        /// error and the next attempt follows. When all attempts fail, ConnectException carries the
        /// last error's message. Example: with servers a;b, where a fails DNS and b's only address
        /// fails the handshake, the message is the handshake error's.
        /// </summary>
        private void connect()
        {
            IPAddress[] serverAddresses = null;
            Exception theServerAddressException = null;

            // Servers come from setServers and the port from setPort; without both, no attempt is
            // made.
            if (this.servers == null || this.servers.Length < 1)
            {
                throw new System.ArgumentException(Webpay.SERVER_ADDRESS_ERROR);
            }

            if (this.serverPort < 1)
            {
                throw new System.ArgumentException("Invalid Server Port Set");
            }

            for (int i = 0; i < this.servers.Length; i++)
            {
                this.DebugMessage("Trying connection " + this.servers[i] + ":" + this.serverPort);
                // A DNS failure here is recorded and the next server is tried.
                try
                {
                    serverAddresses = Dns.GetHostEntry(this.servers[i]).AddressList;
                }
                catch (Exception dnsEx)
                {
                    this.DebugMessage("Unable to resolve: " + dnsEx.Message);
                    theServerAddressException = dnsEx;
                    continue;
                }
                // An empty address list gives no attempts for this server and records no error.
                for (int j = 0; j < serverAddresses.Length; j++)
                {
                    try
                    {
                        this.DebugMessage("Inets: " + serverAddresses[j]?.ToString());
                        try
                        {
                            X509Certificate theCertificate;
                            int theServerPort = this.serverPort;
                            string theServerName = this.servers[i];
                            string theCertificatePath = this.certificatePath;
                            string theCertificatePassword = this.certificatePassword;
                            // The socket is opened by server name and port, not by
                            // serverAddresses[j], so each resolved address only adds one more
                            // attempt against the same name.
                            this.theTcpClient = new TcpClient(theServerName, theServerPort);
                            // Accepts the server certificate only when there are no policy errors;
                            // see OnCertificateValidation.
                            RemoteCertificateValidationCallback RemoteCertificateValidationCallback = OnCertificateValidation;
                            this.DebugMessage("Connection to: " + theServerName + ":" + theServerPort);
                            // false means closing the SslStream also closes the TCP stream beneath
                            // it.
                            this.sslStream = new SslStream(this.theTcpClient.GetStream(), false, RemoteCertificateValidationCallback);
                            // Set Timeout Values - This will affect certain behaviours.
                            // ReadTimeout is possible overkill as the read does not occur immediately after the write
                            this.sslStream.ReadTimeout = this.getSslTimeoutRead();
                            this.sslStream.WriteTimeout = this.getSslTimeoutWrite();
                            this.DebugMessage("SSL Stream Timeouts. Read [" + sslStream.ReadTimeout + "]; Write [" + sslStream.WriteTimeout + "];");

                            // Retrieve X509KeyStorageFlags Configuration value
                            AvailableFlags x509KeyStorageFlagConfig = this.getX509StorageFlag();

                            // Retrieve Authentication Certificate.
                            if (x509KeyStorageFlagConfig == AvailableFlags.None)
                            {
                                // The certificate is loaded again on every attempt, so a wrong
                                // passphrase fails every address the same way.
                                theCertificate = new X509Certificate(this.certificatePath, this.certificatePassword);
                                this.DebugMessage("Certificate loaded (a)");
                            }
                            else
                            {
                                // Reached only for DefaultKeySet, UserKeySet or MachineKeySet,
                                // since None takes the branch above.
                                X509KeyStorageFlags x509KeyStorageFlagType = this.getX509KeyStorageFlagType(x509KeyStorageFlagConfig);
                                theCertificate = new X509Certificate(this.certificatePath, this.certificatePassword, x509KeyStorageFlagType);
                                this.DebugMessage("Certificate loaded with " + x509KeyStorageFlagType.ToString());
                            }

                            X509CertificateCollection certCol = new X509CertificateCollection();

                            certCol.Add(theCertificate);

                            this.DebugMessage("Begin Authentication");
                            // Offers the client certificate. SslProtocols.None leaves the protocol
                            // choice to the operating system's defaults, and false turns off
                            // revocation checking of the server certificate.
                            this.sslStream.AuthenticateAsClient(theServerName, certCol, SslProtocols.None, false);
                            this.DebugMessage("Finished Authentication");

                            // If the handshake returns without authenticating, the loop moves to
                            // the next address without recording an error.
                            if (this.sslStream.IsAuthenticated)
                            {
                                this.showSslInfo(theServerName, this.sslStream);
                                // This exits the loop. On Success
                                return;
                            }

                            this.DebugMessage("Not Authenticated.");
                        }
                        catch (CryptographicException ex)
                        {
                            string errText = ex.Message;
                            // Replaces the platform's wrong-password text with one that names the
                            // certificate. The match is on an English message prefix, so any other
                            // text passes through unchanged.
                            if (ex.Message.StartsWith("The specified network password is not correct."))
                            {
                                errText = "The specified certificate password is not correct.";
                            }
                            this.DebugMessage("CryptographicException: " + errText);
                            if (ex.InnerException != null)
                            {
                                this.DebugMessage("Inner exception: " + ex.InnerException.Message);
                            }
                            // Only the reworded message is kept; the outer catch records it and
                            // the loop moves on.
                            throw new CryptographicException(errText);
                        }
                        catch (AuthenticationException ex)
                        {
                            this.DebugMessage("AuthenticationException: " + ex.Message);

                            if (ex.InnerException != null)
                            {
                                this.DebugMessage("Inner exception: " + ex.InnerException.Message);
                            }
                            throw ex;
                        }
                        catch (SocketException ex)
                        {
                            this.DebugMessage("Socket Exception: " + ex.Message);
                            throw ex;
                        }
                        catch (IOException ex)
                        {
                            this.DebugMessage("IOException: " + ex.Message);
                            throw ex;
                        }
                    }
                    catch (Exception e)
                    {
                        // Every failure of this attempt lands here, so nothing escapes the loops;
                        // the error is kept for the final ConnectException.
                        this.DebugMessage("Unable to connect: ");
                        this.DebugMessage(e.ToString());
                        this.DebugMessage(e.Source);
                        this.DebugMessage(e.Message);
                        theServerAddressException = e;
                    }
                }
            }

            if (theServerAddressException != null)
            {
                // Only the message survives; the exception type and its stack are dropped.
                throw new ConnectException(theServerAddressException.Message);
            }
            // Reached when no attempt threw, for example when every DNS list was empty or no
            // handshake authenticated.
            throw new ConnectException();
        }

        /// <summary>
        /// First exchange on the current stream: sends the request bundle and reads the reply. A
        /// reply with Error set is stored in results and null is returned, which doExecute treats
        /// as failure. Otherwise the reply's reference goes into lastTxnRef and is returned. Send
        /// or read exceptions propagate, so initTransaction can retry on a new connection.
        /// </summary>
        private string connectedInitTransaction()
        {
            this.sendData(this.bundle.toEndString());

            TransactionBundle mBundle = this.readStuff();

            this.DebugMessage("initTransaction: Sending Request");
            if (!(mBundle.Error == null))
            {
                this.results = mBundle;

                return null;
            }

            this.lastTxnRef = mBundle.TxnReference;
            this.results = mBundle;

            this.DebugMessage("initTransaction: TXNREFERENCE is: " + this.lastTxnRef);

            return this.lastTxnRef;
        }

        private void DebugMessage(string message)
        {
            if (!Webpay.debuggingOn)
            {
                return;
            }
        }

        /// <summary>
        /// Opens a new connection and runs the init exchange on it; a failure in connect propagates
        /// unchanged.
        /// </summary>
        private string disconnectedInitTransaction()
        {
            this.connect();
            return this.connectedInitTransaction();
        }

        /// <summary>
        /// Runs the init exchange, then the completion exchange for types other than STATUS. After
        /// a completion that does not throw, the connection goes back to the pool. If completion
        /// throws IOException and results holds a TXNREFERENCE, the request is switched to STATUS
        /// and re-sent up to three times, 500 ms apart. The first initTransaction that does not
        /// throw ends the loop, even if it returned null. Only IOException and its subclasses are
        /// caught.
        /// </summary>
        private void doExecute()
        {
            IOException IOErr = null;
            bool completeSucceeded = false;
            if (this.initTransaction() == null)
            {
                // initTransaction returns null when the reply carries an Error; that reply stays
                // in results for getValue.
                throw new IOException("Unable to retrieve the Transaction reference");
            }
            // Compares the caller-set TRANSACTIONTYPE ignoring case, so status and STATUS both
            // skip the completion exchange.
            if (!STATUS.ToUpper().Equals(this.bundle.getValue(TRANSACTIONTYPE).ToUpper()))
            {
                try
                {
                    this.completeTransaction();

                    this.manageConnection(Webpay.RETURN_CONNECTION);
                    // If the result was positive we can skip the additional checks.
                    return;
                }
                catch (IOException ex)
                {
                    this.DebugMessage("Complete Transaction Exception: " + ex.Message);
                    completeSucceeded = false;
                    IOErr = ex;
                }
                // results is the final reply if completion read one, otherwise still the init
                // reply, so a reference from init is enough to take the status path.
                if (this.getValue("TXNREFERENCE") == null)
                {
                    // With no reference there is nothing to query, so the completion error is
                    // rethrown.
                    throw IOErr;
                }
                else
                {
                    // now check the status more times
                    this.setValue(TRANSACTIONTYPE, STATUS);
                    // Example: if the first two tries throw IOException and the third succeeds,
                    // the caller sees success after about 1 s of sleeps. If all three fail, the
                    // last IOException is thrown after about 1.5 s of sleeps.
                    for (int x = 0; x < 3; x++)
                    {
                        this.DebugMessage("Checking Status for " + this.getValue("TXNREFERENCE"));
                        try
                        {
                            // initTransaction copies TXNREFERENCE from results into the request
                            // and may reuse a pooled stream or connect anew.
                            this.initTransaction();
                            completeSucceeded = true;
                            this.manageConnection(Webpay.RETURN_CONNECTION);
                            return;
                        }
                        catch (IOException ex)
                        {
                            completeSucceeded = false;
                            IOErr = ex;
                        }

                        try
                        {
                            Thread.Sleep(500);
                        }
                        catch (System.Exception e)
                        {
                            this.DebugMessage("Sleep interupted " + e.Message);
                        }
                    }

                    if (!completeSucceeded)
                    {
                        throw IOErr;
                    }
                }
            }
        }

        /// <summary>
        /// Public entry point. It runs doExecute under the execute timeout, which is 45000 ms by
        /// default and limited to 30000 to 60000 ms through config. Other exceptions from doExecute
        /// reach the caller through EndInvoke.
        /// </summary>
        public virtual void execute()
        {
            try
            {
                Webpay.CallWithTimeout(this.doExecute, getExecuteMethodTimeout());
            }
            // A .NET TimeoutException is thrown on time out...
            catch (TimeoutException)
            {
                this.DebugMessage("The execute method has timed out.");
                // The reference test only chooses the debug text: it suggests a status transaction
                // when results holds a reference and a plain repeat when it does not. Both paths
                // rethrow the TimeoutException.
                if (this.getValue("TXNREFERENCE") != null)
                {
                    this.DebugMessage("TxnRef set in bundle [" + this.bundle.getValue("TXNREFERENCE") + "]. A status transaction should be performed.");
                }
                else
                {
                    this.DebugMessage("No TxnRef was created for this transaction so it can safely be repeated.");
                }
                throw;
            }
        }

        /// <summary>
        /// Runs on the finalizer thread. A stream handed to the pool is no longer referenced by
        /// this instance, so only a stream this instance still holds is closed here.
        /// </summary>
        ~Webpay()
        {
            this.DebugMessage("In Destructor. Close streams");

            if (this.sslStream != null)
            {
                this.sslStream.Flush();
                this.sslStream.Close();
            }

            if (this.sslStream != null)
            {
                this.sslStream.Dispose();
            }

            // theTcpClient is null after the stream was pooled, and it is never set for a stream
            // taken from the pool, so in those cases no socket is closed here.
            if (this.theTcpClient != null)
            {
                this.DebugMessage("Close tcp connection");
                this.theTcpClient.Close();
            }
        }

        /// <summary>
        /// Reads the setting once and caches it in a static field, so later config changes are not
        /// picked up. The result is always between 30000 and 60000, because out-of-range or
        /// unreadable input gives 45000.
        /// </summary>
        private int getExecuteMethodTimeout()
        {
            if (Webpay.executeMethodTimeout <= 0)
            {
                Webpay.executeMethodTimeout = this.getTimeoutSetting("webpay.dll.executeMethodTimeout", Webpay.EXECUTE_METHOD_TIMEOUT_DEFAULT, Webpay.EXECUTE_METHOD_TIMEOUT_MIN, Webpay.EXECUTE_METHOD_TIMEOUT_MAX);
            }

            return Webpay.executeMethodTimeout;
        }

        /// <summary>
        /// Cached like the execute timeout. For example, a setting of 500 is below 1000 and becomes
        /// 15000.
        /// </summary>
        private int getSslTimeoutRead()
        {
            if (Webpay.sslTimeoutRead <= 0)
            {
                Webpay.sslTimeoutRead = this.getTimeoutSetting("webpay.dll.sslTimeoutRead", Webpay.SSL_TIMEOUT_READ_DEFAULT, Webpay.SSL_TIMEOUT_READ_MIN, Webpay.SSL_TIMEOUT_READ_MAX);
            }

            return Webpay.sslTimeoutRead;
        }

        /// <summary>
        /// Same pattern with its own key. For example, a setting of 40000 is above 30000 and
        /// becomes 15000.
        /// </summary>
        private int getSslTimeoutWrite()
        {
            if (Webpay.sslTimeoutWrite <= 0)
            {
                Webpay.sslTimeoutWrite = this.getTimeoutSetting("webpay.dll.sslTimeoutWrite", Webpay.SSL_TIMEOUT_WRITE_DEFAULT, Webpay.SSL_TIMEOUT_WRITE_MIN, Webpay.SSL_TIMEOUT_WRITE_MAX);
            }

            return Webpay.sslTimeoutWrite;
        }

        /// <summary>
        /// Maps the app setting to AvailableFlags by exact, case-sensitive comparison with the enum
        /// names. A missing, empty or unreadable setting uses defaultValue's name. Any other text,
        /// such as machinekeyset, also falls back to defaultValue.
        /// </summary>
        private AvailableFlags getStorageFlagSetting(string propertyName, AvailableFlags defaultValue)
        {
            AvailableFlags result;
            string theValue = "";

            try
            {
                // AppSettings returns null for a missing key, which the next check treats the same
                // as empty; if the read throws, theValue stays empty.
                theValue = System.Configuration.ConfigurationSettings.AppSettings[propertyName];
            }
            catch (Exception ex)
            {
                this.DebugMessage("Exception reading x509KeyStorageFlag config value. " + propertyName + " " +  ex.Message);
            }

            if (theValue == null || theValue.Equals(""))
            {
                theValue = System.Enum.GetName(typeof(AvailableFlags), defaultValue);
                this.DebugMessage(propertyName + " config value could not be read. Using default value for X509KeyStorageFlag [" + theValue + "]");
            }

            if (theValue.Equals(System.Enum.GetName(typeof(AvailableFlags), AvailableFlags.None)))
            {
                result = AvailableFlags.None;
                this.DebugMessage("Setting Flag value to: None");
            }
            else if (theValue.Equals(System.Enum.GetName(typeof(AvailableFlags), AvailableFlags.DefaultKeySet)))
            {
                result = AvailableFlags.DefaultKeySet;
                this.DebugMessage("Setting Flag value to: DefaultKeySet");
            }
            else if (theValue.Equals(System.Enum.GetName(typeof(AvailableFlags), AvailableFlags.MachineKeySet)))
            {
                result = AvailableFlags.MachineKeySet;
                this.DebugMessage("Setting Flag value to: MachineKeySet");
            }
            else if (theValue.Equals(System.Enum.GetName(typeof(AvailableFlags), AvailableFlags.UserKeySet)))
            {
                result = AvailableFlags.UserKeySet;
                this.DebugMessage("Setting Flag value to: UserKeySet");
            }
            else
            {
                this.DebugMessage("Config value used for " + propertyName + " [" + theValue + "] is invalid. Using default value " + defaultValue);
                result = defaultValue;
            }

            this.DebugMessage("X509StorageFlag value " + propertyName + " set to [" + result + "];");

            return result;
        }

        /// <summary>
        /// Reads an integer app setting and returns it only if it lies between minValue and
        /// maxValue inclusive, else defaultValue. A missing key gives null, which Convert.ToInt32
        /// turns into 0; non-numeric text throws and leaves -1. Both then fail the range check.
        /// Example with 1000 to 30000 and default 15000: 20000 is kept, while 0 and 45000 become
        /// 15000.
        /// </summary>
        private int getTimeoutSetting(string propertyName, int defaultValue, int minValue, int maxValue)
        {
            int theValue = -1;

            try
            {
                theValue = Convert.ToInt32(System.Configuration.ConfigurationSettings.AppSettings[propertyName]);
            }
            catch (Exception ex)
            {
                this.DebugMessage("Exception reading timeout config value. " + propertyName +" " + ex.Message);
            }

            // The bounds are inclusive, so a value exactly equal to minValue or maxValue is kept.
            if (theValue < minValue || theValue > maxValue)
            {
                theValue = defaultValue;
                this.DebugMessage("timeout value unable to set via config " + propertyName + ". Value must be between [" + minValue + "] and [" + maxValue + "]. Default setting will be used.");

            }

            this.DebugMessage("Timeout value " + propertyName + " set to [" + theValue + "];");

            return theValue;
        }

        /// <summary>
        /// Retrieves the value of an input or response field, the SSL connection must be established first.
        /// </summary>
        /// <param name="name">Name of the field</param>
        /// <returns>Value corresponding to the provided field name</returns>
        public virtual string getValue(string name)
        {
            // Reads from results, the last reply, not from the request bundle that setValue
            // writes.
            if (this.results == null)
            {
                return null;
            }
            return this.results.getValue(name);
        }

        /// <summary>
        /// Converts passed in AvailableFlags flag value to a X509KeyStorageFlags raw type
        /// </summary>
        /// <param name="theFlag">String Value of the config setting</param>
        /// <returns></returns>
        private X509KeyStorageFlags getX509KeyStorageFlagType(AvailableFlags theFlag)
        {
            //E.g. theFlag == "X509KeyStorageFlags.DefaultKeySet"
            if (theFlag == AvailableFlags.DefaultKeySet)
            {
                return X509KeyStorageFlags.DefaultKeySet;
            }

            //E.g. theFlag == "X509KeyStorageFlags.MachineKeySet"
            if (theFlag == AvailableFlags.MachineKeySet)
            {
                return X509KeyStorageFlags.MachineKeySet;
            }

            //E.g. theFlag == "X509KeyStorageFlags.UserKeySet"
            if (theFlag == AvailableFlags.UserKeySet)
            {
                return X509KeyStorageFlags.UserKeySet;
            }

            // Reached for None or any unlisted value; connect never passes None here.
            return X509KeyStorageFlags.DefaultKeySet;
        }

        /// <summary>
        /// Retrieves and caches the config setting relating to the X509KeyStorageFlags
        /// </summary>
        /// <returns>Relevant AvailableFlags Enum value if set, else X509_KEY_STORAGE_FLAG_DEFAULT</returns>
        private AvailableFlags getX509StorageFlag()
        {
            AvailableFlags x509KeyStorageFlagConfig;

            // Retrieve the configuration value
            if (!Webpay.x509KeyStorageFlagInitialised)
            {
                // Once the flag is set, this config key is not read again in the process.
                Webpay.x509KeyStorageFlagValue = this.getStorageFlagSetting("webpay.dll.X509KeyStorageFlag", AvailableFlags.None);
                Webpay.x509KeyStorageFlagInitialised = true;
            }

            x509KeyStorageFlagConfig = Webpay.x509KeyStorageFlagValue;

            return x509KeyStorageFlagConfig;
        }

        /// <summary>
        /// Prepares the request and runs the init exchange on a pooled stream if one is available,
        /// otherwise on a new connection. A pooled stream that fails in any way is treated as stale
        /// and replaced by one fresh connection, and a failure on that fresh connection propagates.
        /// </summary>
        private string initTransaction()
        {
            this.bundle.setValue("CLIENTID", this.clientID);
            // KEEPALIVE=TRUE goes on every request; whether the stream is pooled afterwards
            // depends on the reply's SERVERKEEPALIVE.
            this.bundle.setValue(KEEPALIVE, TRUE);
            // Carries the previous reply's reference forward; this is how the status re-queries in
            // doExecute name the transaction.
            if (this.getValue("TXNREFERENCE") != null)
            {
                this.bundle.setValue("TXNREFERENCE", this.getValue("TXNREFERENCE"));
                this.DebugMessage("TxnRef set in bundle [" + this.bundle.getValue("TXNREFERENCE") + "]");
            }

            // Returns true if we grab a connection
            if (!this.manageConnection(Webpay.GET_CONNECTION))
            {
                return this.disconnectedInitTransaction();
            }
            else
            {
                try
                {
                    return this.connectedInitTransaction();
                }
                catch (Exception ex)
                {
                    this.DebugMessage("Stale Connection Encountered - Retrying... " + ex.Message);
                    return this.disconnectedInitTransaction();
                }
            }
        }

        /// <summary>
        /// Validates all three arguments before storing anything. A bad clientID or a missing file
        /// raises ArgumentException, and an empty passphrase raises FileNotFoundException; the
        /// constructor rewraps all of them.
        /// </summary>
        private void initWebpay(string clientID, string certificatePath, string certificatePassphrase)
        {

            if (clientID == null || clientID == "")
            {
                string errorMsg = "Invalid clientID: " + clientID;
                this.DebugMessage(errorMsg);
                throw new System.ArgumentException(errorMsg);
            }

            // Do not initialise webpay without valid certificate details
            if (!File.Exists(certificatePath))
            {
                string errorMsg = "Invalid certificate Path: File Not Found at " + certificatePath;
                this.DebugMessage(errorMsg);
                throw new System.ArgumentException(errorMsg);
            }

            if (certificatePassphrase == null || certificatePassphrase == "")
            {
                string errorMsg = "Invalid certificate passphrase format.";
                this.DebugMessage(errorMsg);
                throw new System.IO.FileNotFoundException(errorMsg);
            }

            this.clientID = clientID;
            this.certificatePath = certificatePath;
            this.certificatePassword = certificatePassphrase;
            this.passphrase = this.certificatePassword.ToCharArray();
            // These three fields go out with every request on this instance, since bundle is
            // reused across calls.
            this.bundle.setValue(VERSION_LABEL, VERSION);
            this.bundle.setValue(CLIENTTYPE_LABEL, CLIENTTYPE);
            this.bundle.setValue(VERSION_SYSTEM_ENV_VER_LABEL, Webpay.VERSION_SYSTEM_ENV_VER);

        }

        /// <summary>
        /// When debugging is on, builds a one-line summary of up to five reply fields, skipping any
        /// that are absent, such as TXNREFERENCE=X;RESPONSECODE=Y;.
        /// </summary>
        private void logBasicDetails()
        {
            if (!Webpay.debuggingOn)
            {
                return;
            }

            StringBuilder sb = new StringBuilder();
            sb.Append("BasicDetails: ");
            if (this.results != null)
            {
                string[] arrayNames = { "TXNREFERENCE", "RESULT", "RESPONSECODE", "RESPONSETEXT", "ERROR" };
                string[] array = arrayNames;
                foreach (string text in array)
                {
                    string value = this.results.getValue(text);
                    if (value != null)
                    {
                        sb.Append(text);
                        sb.Append("=");
                        sb.Append(value);
                        sb.Append(";");
                    }
                }
            }
            this.DebugMessage(sb.ToString());
        }

        /// <summary>
        /// GET_CONNECTION moves a pooled stream into sslStream and returns true, or returns false
        /// when the pool is empty. Any other operation returns the current stream to the pool or
        /// closes it, and returns true. The queue for a key is created on first use.
        /// </summary>
        private bool manageConnection(int operation)
        {

            this.DebugMessage("In Managed Connection.... trying operation [" + operation.ToString() + "]");
            object theManagedConnection = null;
            ManagedConnection tMC = null;
            bool keepAlive = false;

            if (this.servers == null || this.servers.Length < 1)
            {
                throw new System.ArgumentException(Webpay.SERVER_ADDRESS_ERROR);
            }

            // The key is a plain concatenation of certificate path, port and first server; for
            // example, certs/a.pfx, 443 and gw1 give certs/a.pfx443gw1.
            System.Collections.Queue mc = (System.Collections.Queue)connectionsHT[this.certificatePath + this.serverPort.ToString() + this.servers[0]];

            if (mc == null)
            {
                this.DebugMessage("No Connections... lets initialise the queue");
                // Synchronized so that instances on different threads can share it. 10 is only the
                // initial capacity; the Count check below enforces the cap.
                mc = Queue.Synchronized(new System.Collections.Queue(10));
                connectionsHT.Add(this.certificatePath + this.serverPort.ToString() + this.servers[0], mc);
            }


            switch (operation)
            {
                case Webpay.GET_CONNECTION:

                    this.DebugMessage("Looking for a connection");

                    if (mc.Count > 0)
                    {
                        this.DebugMessage("Grabbing a connection off the queue");
                        theManagedConnection = mc.Dequeue();
                    }

                    if (theManagedConnection == null)
                    {
                        this.DebugMessage("No Connections Available - Creating New...");
                        return false;
                    }

                    this.DebugMessage("Using Re-cycled Connection");
                    tMC = (ManagedConnection)theManagedConnection;
                    // The stream leaves the wrapper, so the wrapper's finalizer will not dispose a
                    // stream that is now in use.
                    this.sslStream = tMC.theSslStream;
                    tMC.theSslStream = null;

                    return true;

                default:

                    // Pooling needs the reply to carry SERVERKEEPALIVE exactly equal to TRUE; any
                    // other value, or none, closes the stream.
                    keepAlive = Webpay.TRUE.Equals(this.getValue("SERVERKEEPALIVE"));

                    // Ten is the per-key cap: with 10 already queued, the stream is closed
                    // instead. & evaluates both sides but gives the same result as && here.
                    if (mc.Count < 10 & keepAlive)
                    {
                        this.DebugMessage("Returning Connection to Queue");
                        tMC = new ManagedConnection(this.sslStream);
                        mc.Enqueue(tMC);
                        // Dropping both references hands the stream to the pool, so this
                        // instance's finalizer will not close it.
                        this.sslStream = null;
                        this.theTcpClient = null;
                    }
                    else
                    {
                        this.DebugMessage(keepAlive ? "Queue Full, closing connection" : "Server Reports Keepalive Not Supported, Closing");
                        try
                        {
                            this.DebugMessage("Closing SSL Stream");
                            if (this.sslStream != null)
                            {
                                this.sslStream.Close();
                            }
                        }
                        catch (Exception e)
                        {
                            this.sslStream = null;
                            this.DebugMessage("Exception closing stream " + e?.ToString());
                        }
                    }

                    return true;
            }
        }

        /// <summary>
        /// Accepts the server certificate only when the platform reports no policy errors, such as
        /// a name mismatch or an untrusted chain. Any error makes AuthenticateAsClient fail with an
        /// AuthenticationException.
        /// </summary>
        private bool OnCertificateValidation(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            this.DebugMessage("OnCertificateValidation");

            if (sslPolicyErrors != SslPolicyErrors.None)
            {
                this.DebugMessage("Certificate Warning: " + sslPolicyErrors.ToString());
            }

            return sslPolicyErrors == SslPolicyErrors.None;
        }

        private TransactionBundle readStuff()
        {
            // TransactionBundle.getTransactionBundle parses the reply; the stream's ReadTimeout
            // bounds each blocking read.
            return TransactionBundle.getTransactionBundle(this.sslStream);
        }

        private void sendData(string data)
        {
            try
            {
                this.DebugMessage("Sending data.");
                // Both the buffer and the count come from running data through the SupportClass
                // conversions.
                this.sslStream.Write(SupportClass.ToByteArray(SupportClass.ToSByteArray(SupportClass.ToByteArray(data))), 0, SupportClass.ToSByteArray(SupportClass.ToByteArray(data)).Length);
                this.sslStream.Flush();
            }
            catch (Exception e)
            {
                this.DebugMessage("Exception e =" + e.Message);
                // Write failures, including an IOException when WriteTimeout expires, are rethrown
                // as they are.
                throw;
            }
        }

        /// <summary>
        /// No range check here; connect rejects values below 1.
        /// </summary>
        public virtual void setPort(int port)
        {
            this.serverPort = port;
        }

        /// <summary>
        /// A non-numeric string leaves the previous port in place. int.Parse still throws for null
        /// or out-of-range text, since only FormatException is caught.
        /// </summary>
        public virtual void setPort(string port)
        {
            try
            {
                this.serverPort = int.Parse(port);
            }
            catch (FormatException e)
            {
                string errorMessage = "Invalid Value for Port [" + port + "] " + e.Message;
                this.DebugMessage(errorMessage);
            }
        }



        /// <summary>
        /// Expects a semicolon-separated list, which connect tries in order; the first entry also
        /// keys the connection pool.
        /// </summary>
        public virtual void setServers(string servers)
        {
            this.servers = StringTools.split(servers, ';');
        }

        /// <summary>
        /// DEBUG is intercepted and never sent: TRUE or ON, in exact case, turns on the static
        /// switch for all instances, and any other value turns it off. Every other name goes into
        /// the request bundle, which persists across execute calls.
        /// </summary>
        public virtual void setValue(string name, string val)
        {
            if (name.Equals("DEBUG"))
            {
                Webpay.debuggingOn = val.Equals(Webpay.TRUE) || val.Equals("ON");
            }
            else
                this.bundle.setValue(name, val);
        }

        /// <summary>
        /// Reports the negotiated TLS properties of the authenticated stream, only when debugging
        /// is on.
        /// </summary>
        private void showSslInfo(string serverName, SslStream sslStream)
        {
            if (!Webpay.debuggingOn) return;
            this.DebugMessage("SSL Connect Report for :     " + serverName);
            this.DebugMessage("Is Authenticated:            " + sslStream.IsAuthenticated.ToString());
            this.DebugMessage("Is Encrypted:                " + sslStream.IsEncrypted.ToString());
            this.DebugMessage("Is Signed:                   " + sslStream.IsSigned.ToString());
            this.DebugMessage("Is Mutually Authenticated:   " + sslStream.IsMutuallyAuthenticated.ToString());
            this.DebugMessage("IsServer:                    " + sslStream.IsServer.ToString());
            this.DebugMessage("Hash Algorithm:              " + sslStream.HashAlgorithm.ToString());
            this.DebugMessage("Hash Strength:               " + sslStream.HashStrength.ToString());
            this.DebugMessage("Cipher Algorithm:            " + sslStream.CipherAlgorithm.ToString());
            this.DebugMessage("Cipher Strength:             " + sslStream.CipherStrength.ToString());
            this.DebugMessage("Key Exchange Algorithm:      " + sslStream.KeyExchangeAlgorithm.ToString());
            this.DebugMessage("Key Exchange Strength:       " + sslStream.KeyExchangeStrength.ToString());
            this.DebugMessage("SSL Protocol:                " + sslStream.SslProtocol.ToString());
        }

        /// <summary>
        /// Describes the last reply, not the request.
        /// </summary>
        public override string ToString()
        {
            return this.results.toLogString();
        }

        /// <summary>
        /// Names the three X509KeyStorageFlags values the config may use, plus None, which loads
        /// the certificate without storage flags. These numbers are not the X509KeyStorageFlags
        /// values; getX509KeyStorageFlagType maps between the two.
        /// </summary>
        private enum AvailableFlags
        {
            None = 0,
            DefaultKeySet = 1,
            UserKeySet = 2,
            MachineKeySet = 3
        }

        /// <summary>
        /// Returns results, the last reply, not the request bundle field.
        /// </summary>
        private TransactionBundle Bundle
        {
            get
            {
                return this.results;
            }
        }

        /// <summary>
        /// Provides a String[] of all the response fields returned by the iPayment Gateway in response to the Last SSL connection.
        /// </summary>
        public string[] ResponseNames
        {
            get
            {
                // Names come from results, so after a failed completion they are those of the last
                // reply actually read.
                if (this.results == null)
                {
                    return new string[0];
                }
                return this.results.Names;
            }
        }

        /// <summary>
        /// Holds a pooled stream. The stream is taken out of the wrapper when it is dequeued, so
        /// the finalizer disposes only a stream the wrapper still holds.
        /// </summary>
        private class ManagedConnection
        {
            /// <summary>
            /// Backing field; it is set when the stream is enqueued and cleared through
            /// theSslStream when it is dequeued.
            /// </summary>
            private SslStream mcSslStream;

            public ManagedConnection(SslStream _theSslStream)
            {
                this.theSslStream = _theSslStream;
            }

            ~ManagedConnection()
            {
                if (this.theSslStream != null)
                {
                    this.theSslStream.Dispose();
                }
            }

            public SslStream theSslStream
            {
                get
                {
                    return this.mcSslStream;
                }
                set
                {
                    this.mcSslStream = value;
                }
            }
        }
    }
}
