namespace webpay.client
{
    using System;

    /// <summary>
    /// Raised when no gateway server of the list could be reached.
    /// </summary>
    public class ConnectException : Exception
    {
        public ConnectException() : base("Unable to connect to any gateway server")
        {
        }

        public ConnectException(string message) : base(message)
        {
        }
    }
}
