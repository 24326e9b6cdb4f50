namespace webpay.client
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;

    /// <summary>
    /// The named fields of one request to, or one reply from, the gateway. On the wire a bundle is
    /// one line per field, NAME=VALUE with the value percent-encoded, closed by a line END.
    /// </summary>
    public class TransactionBundle
    {
        private const string END = "END";

        private readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> names = new List<string>();

        /// <summary>
        /// The ERROR field of a reply, or null when the reply has none.
        /// </summary>
        public string Error
        {
            get { return this.getValue("ERROR"); }
        }

        /// <summary>
        /// The TXNREFERENCE field, or null when it is not set.
        /// </summary>
        public string TxnReference
        {
            get { return this.getValue("TXNREFERENCE"); }
        }

        /// <summary>
        /// The names of the fields, in the order they were first set.
        /// </summary>
        public string[] Names
        {
            get { return this.names.ToArray(); }
        }

        /// <summary>
        /// Returns the value of a field, or null when the field is not set.
        /// </summary>
        public string getValue(string name)
        {
            string value;
            return this.values.TryGetValue(name, out value) ? value : null;
        }

        /// <summary>
        /// Sets a field; a null value removes it.
        /// </summary>
        public void setValue(string name, string value)
        {
            if (value == null)
            {
                if (this.values.Remove(name))
                {
                    this.names.RemoveAll(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
                }
                return;
            }
            if (!this.values.ContainsKey(name))
            {
                this.names.Add(name);
            }
            this.values[name] = value;
        }

        /// <summary>
        /// The bundle as it is sent: each field on a line, then the END line.
        /// </summary>
        public string toEndString()
        {
            StringBuilder sb = new StringBuilder();
            foreach (string name in this.names)
            {
                sb.Append(name).Append('=').Append(Uri.EscapeDataString(this.values[name])).Append('\n');
            }
            sb.Append(END).Append('\n');
            return sb.ToString();
        }

        /// <summary>
        /// The fields as NAME=VALUE pairs separated by semicolons, for a log.
        /// </summary>
        public string toLogString()
        {
            StringBuilder sb = new StringBuilder();
            foreach (string name in this.names)
            {
                sb.Append(name).Append('=').Append(this.values[name]).Append(';');
            }
            return sb.ToString();
        }

        /// <summary>
        /// Reads one bundle from the stream, up to and including its END line.
        /// </summary>
        public static TransactionBundle getTransactionBundle(Stream stream)
        {
            TransactionBundle bundle = new TransactionBundle();
            while (true)
            {
                string line = readLine(stream);
                if (line == null)
                {
                    throw new IOException("The connection closed before the end of the reply");
                }
                if (line == END)
                {
                    return bundle;
                }
                int equals = line.IndexOf('=');
                if (equals > 0)
                {
                    bundle.setValue(line.Substring(0, equals), Uri.UnescapeDataString(line.Substring(equals + 1)));
                }
            }
        }

        private static string readLine(Stream stream)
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
